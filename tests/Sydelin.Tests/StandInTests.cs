/*
 * Runs Amplifier, Instrument and the ports end to end against one device reached by a TCP name and
 * a GPIB name. The tests cover enumeration, failed opens, settings that read back, GPIB checksum
 * mode, the front panel, serial polls and the GPIB bus calls. Two tests use their own listener
 * instead: one sends Port_TCP a reply exactly as long as its read buffer, and one points the GPIB
 * library at a scripted device through the NI4882_STANDIN environment variable and restores it
 * afterwards. Tests that lock the device or change its GPIB mode set these back before they end.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Sydelin;
using Xunit;

namespace Sydelin.Tests
{
    /// <summary>The library's jobs against the amplifier stand-in: run inside stubs/with-amplifier.sh.</summary>
    public class StandInTests
    {
        /// <summary>
        /// The same device is listed under both names, so tests loop over them to check that both
        /// transports give the same answers.
        /// </summary>
        const string Tcp = "TCP_127.0.9.1:9761";
        const string Gpib = "GPIB.0.1";

        static Amplifier Open(string name)
        {
            var amp = new Amplifier();
            // Any test that opens through this helper stops at once if the name does not open
            // fully.
            Assert.Equal(ReturnCodes.S_FULL, amp.Open(name));
            return amp;
        }

        [Fact]
        public void EnumerateListsTcpAndGpib()
        {
            // Enumerate lists each name followed by ": " and the device's identification, which is
            // read over TCP to build the expected entries.
            var list = new Instrument().Enumerate();
            string idn = Open(Tcp).Identification;
            Assert.Contains(Tcp + ": " + idn, list);
            Assert.Contains(Gpib + ": " + idn, list);
        }

        [Theory]
        [InlineData("TCP_127.0.9.2")]
        [InlineData("GPIB.0.2")]
        [InlineData("GPIB.0: Interface")]
        [InlineData("NOTHING")]
        public void OpenWhereNothingAnswers(string name)
        {
            var amp = new Amplifier();
            // Unanswered addresses, a GPIB interface entry and an unknown prefix all fail with
            // S_ERROR and leave no adaptor, which AdaptorName reports as "None".
            Assert.Equal(ReturnCodes.S_ERROR, amp.Open(name));
            Assert.Equal("None", amp.AdaptorName());
        }

        [Theory]
        [InlineData(Tcp + ": listed")]
        [InlineData(Gpib + ": listed")]
        public void SetValuesReadBack(string name)
        {
            // The name keeps the ": description" suffix that Enumerate adds, so Open must accept
            // names as listed.
            var amp = Open(name);
            amp.SetSN(4242);
            amp.SetModel("M 9");
            amp.SetManuf("Maker");
            // Manufacturer, model and serial number, set separately, come back as the first three
            // comma-separated fields of the identification.
            Assert.StartsWith("Maker,M 9,4242,", amp.Identification);
            amp.Locked = "1";
            Assert.Equal("1", amp.Locked);
            amp.Locked = "0";
            Assert.Equal("0", amp.Locked);
            amp.BootState = "1";
            amp.GpibAddress = "7";
            amp.ScaleFwd = "1.5";
            amp.ScaleRef2 = "0.5";
            amp.CoolDownTime = "45";
            amp.OutputLimit = "80";
            amp.TemperatureLimit = "70";
            amp.FanTemperature = "35";
            amp.SetDemo("1");
            // Each setter is read back through its matching getter, in the order it was set.
            Assert.Equal(new[] { "1", "7", "1.5", "0.5", "45", "80", "70", "35", "1" },
                new[] { amp.BootState, amp.GpibAddress, amp.ScaleFwd, amp.ScaleRef2, amp.CoolDownTime, amp.OutputLimit, amp.TemperatureLimit, amp.FanTemperature, amp.Demo });
            // UNMUTE puts the amplifier in operate, read back as "1"; Standby returns it to "0".
            amp.Command("UNMUTE");
            Assert.Equal("1", amp.Operate);
            amp.Standby();
            Assert.Equal("0", amp.Operate);
            Assert.Equal("OK", amp.ClearAll());
            Assert.Equal("OK", amp.ClearTime());
            Assert.Equal("OK", amp.ClearTemp());
            // These readings only need to be free of error replies, since their values depend on
            // the device.
            Assert.DoesNotContain(new[] { amp.Uptime, amp.Runtime, amp.Temp, amp.SupplyA, amp.Power, amp.Reflected, amp.Fault, amp.Interlock }, r => r.StartsWith("Error"));
            Assert.Equal("Error: UNRECOGNISED COMMAND", amp.Query("NO_SUCH?"));
            amp.Close();
            // After Close, Identification gives the lower-case not-connected text.
            Assert.Equal("Error: not connected", amp.Identification);
        }

        [Fact]
        public void GpibChecksumMode()
        {
            var amp = Open(Gpib);
            // Queries must still work in checksum mode, and while the device is locked the serial
            // poll text contains " B2 "; the mode is set back to 0 so later tests use plain mode.
            amp.GpibMode = "1";
            Assert.Equal("1", amp.GpibMode);
            Assert.StartsWith("Maker,", amp.Identification);
            amp.Locked = "1";
            Assert.Contains(" B2 ", amp.SerialPoll());
            amp.Locked = "0";
            amp.GpibMode = "0";
            Assert.Equal("0", amp.GpibMode);
        }

        [Fact]
        public void FrontPanel()
        {
            var amp = Open(Tcp);
            amp.RemoteKey = 2;
            // Display must equal the 16 DISP_BUF? chunks decoded one by one, and the picture must
            // not be all zeros after remote key 2.
            byte[] picture = amp.Display;
            byte[] drawn = Enumerable.Range(0, 16).SelectMany(i => Convert.FromBase64String(amp.Query("DISP_BUF? " + i))).ToArray();
            Assert.Equal(drawn, picture);
            Assert.Contains(picture, b => b != 0);
            amp.Locked = "1";
            // While locked, Standby lights both the Local and Standby LEDs; unlocking clears
            // Local.
            amp.Standby();
            var leds = amp.RemoteLeds;
            Assert.True(leds.Local && leds.Standby);
            amp.Locked = "0";
            Assert.False(amp.RemoteLeds.Local);
        }

        [Fact]
        public void PollCheckAndType()
        {
            string error = null;
            foreach (var name in new[] { Tcp, Gpib })
            {
                var amp = Open(name);
                // On both transports a serial poll reads "STB: ", then eight space-separated
                // fields and a closing colon.
                Assert.Matches("^STB: (\\S+ ){8}:$", amp.SerialPoll());
                Assert.True(amp.Check(ref error));
                Assert.Equal("AMP, STD, 1", amp.Type);
                amp.Close();
            }
            var gpib = Open(Gpib);
            // DeviceClear and InterfaceClear return empty text on success, Status mentions CIC,
            // and a TCP connection refuses the GPIB-only InterfaceClear.
            Assert.Equal("", gpib.DeviceClear());
            Assert.Equal("", gpib.InterfaceClear());
            Assert.Contains("CIC", (string)gpib.Status());
            Assert.Equal("TRIGGER OK", gpib.Trigger());
            Assert.Equal("Error: Not connected to GPIB", Open(Tcp).InterfaceClear());
        }

        [Fact]
        public void TcpReadOfAReplyThatFillsTheBuffer()
        {
            // The listener sends four bytes to a read that asks for exactly four, so Read must
            // return all of them even though they fill the buffer.
            var device = new TcpListener(IPAddress.Parse("127.0.0.4"), 9761);
            device.Start();
            var port = new Port_TCP();
            try
            {
                // Open connects before AcceptSocket is called; the started listener's backlog
                // holds the connection until it is accepted.
                Assert.Equal(ReturnCodes.S_FULL, port.Open("TCP_127.0.0.4:9761"));
                using (Socket s = device.AcceptSocket())
                {
                    s.Send(Encoding.ASCII.GetBytes("1.0\n"));
                    byte[] buffer = new byte[4];
                    Assert.Equal(4, port.Read(ref buffer, 0, 4, 1000));
                    Assert.Equal("1.0\n", Encoding.ASCII.GetString(buffer));
                }
            }
            finally
            {
                port.Close();
                device.Stop();
            }
        }

        [Fact]
        public void GpibCheckAndTriggerReportTheDevicesErrors()
        {
            // A device on the NI-488.2 stand-in's link whose status byte shows a command error.
            var replies = new Dictionary<string, string> { ["GPIB_MODE?"] = "0", ["*STB?"] = "32", ["*ESR?"] = "32", ["SYST:ERR?"] = "-100,Command Error" };
            // Port 0 lets the system choose a free port, which is then passed to the GPIB library
            // through the environment variable.
            var device = new TcpListener(IPAddress.Loopback, 0);
            device.Start();
            // The background thread acts as the device: it answers known lines, stays silent for
            // others, and closes the socket on QUIT or end of stream.
            new Thread(() =>
            {
                using (TcpClient c = device.AcceptTcpClient())
                {
                    var reader = new StreamReader(c.GetStream());
                    string line;
                    while ((line = reader.ReadLine()) != null && line != "QUIT")
                        if (replies.TryGetValue(line, out string r))
                            c.GetStream().Write(Encoding.ASCII.GetBytes(r + "\n"), 0, r.Length + 1);
                }
            }) { IsBackground = true }.Start();
            string standIn = Environment.GetEnvironmentVariable("NI4882_STANDIN");
            // The old value is kept so the finally block can restore it for the other tests.
            Environment.SetEnvironmentVariable("NI4882_STANDIN", "127.0.0.1:" + ((IPEndPoint)device.LocalEndpoint).Port);
            var gpib = new Connection_GPIB();
            try
            {
                Assert.Equal(ReturnCodes.S_FULL, gpib.Open(Gpib));
                string error = null;
                // With *STB? and *ESR? both scripted as 32, Check returns false and builds its
                // message from a label and the SYST:ERR? reply, ending in CRLF.
                Assert.False(gpib.Check(ref error));
                Assert.Equal("Command Error : -100,Command Error\r\n", error);
                // a device that goes away makes the trigger's bus call fail
                ((NationalInstruments.NI4882.Device)typeof(Connection_GPIB).GetField("GpibDevice", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(gpib)).Write("QUIT");
                // The QUIT written through the library's device object ends the scripted device's
                // loop and closes its socket, so Trigger's bus call fails and comes back as text
                // starting "Error: ".
                Assert.StartsWith("Error: ", gpib.Trigger());
            }
            finally
            {
                gpib.Close();
                Environment.SetEnvironmentVariable("NI4882_STANDIN", standIn);
                device.Stop();
            }
        }
    }
}
