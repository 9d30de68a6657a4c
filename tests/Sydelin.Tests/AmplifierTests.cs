/*
 * Tests Amplifier's reply handling without hardware by putting a ScriptedConnection into the
 * private conn field of Instrument. The scripted connection answers from its Replies table, gives
 * an unrecognised-command error for anything else, and logs every string sent. Tests can therefore
 * check both how Amplifier maps replies for Type, Display and RemoteLeds and which commands its
 * range-checked setters actually send. One test runs with no connection at all to check each
 * member's not-connected text.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Sydelin;
using Xunit;

namespace Sydelin.Tests
{
    /// <summary>A Connection that answers each query from a table and records what was sent.</summary>
    class ScriptedConnection : Connection
    {
        /// <summary>
        /// Keys must match the sent string exactly, arguments included, such as "DISP_BUF? 3".
        /// </summary>
        public Dictionary<string, string> Replies = new Dictionary<string, string>();
        public List<string> Sent = new List<string>();
        /// <summary>
        /// The string is logged before it is answered, so Sent also holds commands that got an
        /// error reply.
        /// </summary>
        public string Query(string str) { Sent.Add(str); return Replies.TryGetValue(str, out var r) ? r : "Error: UNRECOGNISED COMMAND"; }
        /// <summary>
        /// Commands go through the same table and log, which is how the setter test sees them in
        /// Sent.
        /// </summary>
        public string Command(string str) { return Query(str); }
        public List<string> Enumerate() { return new List<string>(); }
        public ReturnCodes Open(string device) { return ReturnCodes.S_FULL; }
        public bool Close() { return true; }
        public bool Attached() { return true; }
        public bool MessageAvailable { get { return false; } }
        public bool Check(ref string error_message) { return true; }
        public bool Wait() { return true; }
        public void SerialPollEnable(bool enabled) { }
        public string SerialPoll() { return ""; }
        public string DeviceClear() { return ""; }
        public string InterfaceClear() { return ""; }
        public string Status() { return ""; }
        public string Trigger() { return ""; }

        public static Amplifier Attach(ScriptedConnection c)
        {
            var amp = new Amplifier();
            // Writes straight into Instrument's private conn field, bypassing Open; if that field
            // were renamed, every test using Attach would fail here.
            typeof(Instrument).GetField("conn", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(amp, c);
            return amp;
        }
    }

    public class AmplifierTests
    {
        [Theory]
        [InlineData("Error: comms failure", "Error: Not Connected")]
        [InlineData("Error: comms not connected", "Error: Not Connected")]
        [InlineData("Error: UNRECOGNISED COMMAND", "AMP, STD, 1")]
        [InlineData("AMP, GSI, 2", "AMP, GSI, 2")]
        public void TypeMapsReplies(string reply, string expected)
        {
            var c = new ScriptedConnection();
            c.Replies["TYPE?"] = reply;
            // Transport errors map to "Error: Not Connected", an unrecognised TYPE? falls back to
            // "AMP, STD, 1", and any other reply is passed through unchanged.
            Assert.Equal(expected, ScriptedConnection.Attach(c).Type);
        }

        [Fact]
        public void NoConnection()
        {
            // With no connection, each member answers with its own wording and case, and
            // Open(null) returns S_ERROR instead of throwing.
            var amp = new Amplifier();
            Assert.Equal("Error: Not Connected", amp.Type);
            Assert.Equal("Error: not connected", amp.Identification);
            Assert.Equal("Error: Not connected to GPIB", amp.DeviceClear());
            Assert.Equal(ReturnCodes.S_ERROR, amp.Open(null));
        }

        [Theory]
        [InlineData(false)]
        [InlineData(true)]   // chunks sent without their '=' padding
        public void DisplayDecodesEveryChunkAndPadding(bool unpadded)
        {
            var c = new ScriptedConnection();
            c.Replies["DISP_BUF"] = "OK";
            // The 512-byte display comes in 16 chunks of 32 bytes, filled by a seeded Random so
            // every run uses the same data. Each 32-byte chunk encodes to 44 Base64 characters
            // ending in one '=', so the unpadded case checks that Display decodes chunks whose
            // padding was removed.
            var expected = new byte[512];
            new Random(7).NextBytes(expected);
            for (int i = 0; i < 16; i++)
            {
                string chunk = Convert.ToBase64String(expected, i * 32, 32);
                c.Replies["DISP_BUF? " + i] = unpadded ? chunk.TrimEnd('=') : chunk;
            }
            Assert.Equal(expected, ScriptedConnection.Attach(c).Display);
        }

        [Theory]
        [InlineData("Error: UNRECOGNISED COMMAND", "Error: UNRECOGNISED COMMAND")]
        [InlineData("AAAA!AAA", "Error: Invalid Base64 data")]
        [InlineData("AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA", "Error: Index out of range")]
        public void DisplayErrors(string chunk, string message)
        {
            // Each case throws a plain Exception: an error reply is passed on as its message, a
            // non-Base64 chunk gets its own text, and the 52 'A's decode to 39 bytes, more than a
            // 32-byte chunk holds.
            var c = new ScriptedConnection();
            c.Replies["DISP_BUF"] = "OK";
            for (int i = 0; i < 16; i++)
                c.Replies["DISP_BUF? " + i] = chunk;
            var ex = Assert.Throws<Exception>(() => ScriptedConnection.Attach(c).Display);
            Assert.Equal(message, ex.Message);
        }

        [Fact]
        public void RemoteLedsBitsAndErrors()
        {
            var c = new ScriptedConnection();
            var amp = ScriptedConnection.Attach(c);
            // 9 sets two bits of the mask, which the asserts show to be Fault and Standby, with
            // Interlock and Local clear.
            c.Replies["DISP_LEDS?"] = "9";
            var leds = amp.RemoteLeds;
            Assert.True(leds.Fault && leds.Standby);
            Assert.False(leds.Interlock || leds.Local);
            // An error reply gives an LED set with Fault and Standby false rather than an
            // exception.
            c.Replies["DISP_LEDS?"] = "Error: comms failure";
            leds = amp.RemoteLeds;
            Assert.False(leds.Fault || leds.Standby);
        }

        [Fact]
        public void SettersCheckRanges()
        {
            var c = new ScriptedConnection();
            var amp = ScriptedConnection.Attach(c);
            // BootState "2" and "x" and GpibAddress "31" and "0" are all refused by the setters,
            // so nothing reaches the connection.
            amp.BootState = "2";
            amp.BootState = "x";
            amp.GpibAddress = "31";
            amp.GpibAddress = "0";
            Assert.Empty(c.Sent);
            amp.BootState = "1";
            amp.GpibAddress = "30";
            // "yes" goes out as GPIB_MODE 0, and Locked "0" is sent as the UNLOCK command rather
            // than as a value.
            amp.GpibMode = "yes";
            amp.Locked = "0";
            Assert.Equal(new[] { "BOOT_STATE 1", "GPIB_ADDR 30", "GPIB_MODE 0", "UNLOCK" }, c.Sent);
        }
    }
}
