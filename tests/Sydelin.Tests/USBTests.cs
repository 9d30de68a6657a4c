/*
 * Checks Connection_USB's report protocol over a FakePort. The tests cover the layout of each
 * 65-byte command report, the reply checks on protocol, length, checksum and sequence, recovery
 * after a read throws, and the limit on command length. Report builds replies in the same layout
 * the connection writes. The last test builds UpdaterUSB32 with no device and pumps the message
 * loop until its error line shows.
 */
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Xunit;

namespace Sydelin.Tests
{
    public class USBTests
    {
        // A USB-STD-CMD response report: reserved, protocol, sequence, length, checksum, text.
        static byte[] Report(byte protocol, ushort seq, string text, int length = -1, int checksumDelta = 0)
        {
            // Byte 0 stays zero, sequence and checksum are 16-bit low byte first, and text starts
            // at byte 7, leaving 58 bytes for it.
            byte[] r = new byte[65];
            byte[] t = Encoding.ASCII.GetBytes(text);
            // The checksum is the plain sum of the text bytes; checksumDelta shifts it to make a
            // reply that must be rejected.
            int sum = t.Sum(b => b) + checksumDelta;
            r[1] = protocol; r[2] = (byte)seq; r[3] = (byte)(seq >> 8);
            // A non-negative length overrides the length byte without changing the text, so a
            // reply can claim more than fits.
            r[4] = (byte)(length < 0 ? t.Length : length);
            r[5] = (byte)sum; r[6] = (byte)(sum >> 8);
            t.CopyTo(r, 7);
            return r;
        }

        [Fact]
        public void QueryWritesHeaderChecksumAndSequence()
        {
            var p = new FakePort();
            var c = FakePort.Attach(new Connection_USB(), p);
            p.Feed(Report(2, 1, "AMP"));
            Assert.Equal("AMP", c.Query("*IDN?"));
            byte[] text = Encoding.ASCII.GetBytes("*IDN?");
            int sum = text.Sum(b => b);
            // The first report carries protocol 1 and sequence 1, then length 5 and the checksum;
            // 7 header bytes plus 5 text bytes leave 53 zero bytes to pad the report to 65.
            Assert.Equal(new byte[] { 0, 1, 1, 0, 5, (byte)sum, (byte)(sum >> 8) }.Concat(text).Concat(new byte[65 - 12]), p.Written);
            p.Written.Clear();
            p.Feed(Report(2, 2, "1"));
            Assert.Equal("1", c.Query("*TST?"));
            // Each query advances the sequence, so the second goes out as 2 and its reply must
            // carry 2.
            Assert.Equal(2, p.Written[2]);
        }

        [Theory]
        [InlineData(3, 1, -1, 0)]   // protocol
        [InlineData(2, 1, 59, 0)]   // length over 58
        [InlineData(2, 1, -1, 1)]   // checksum
        [InlineData(2, 2, -1, 0)]   // sequence
        public void QueryRejectsBadReply(byte protocol, ushort seq, int length, int checksumDelta)
        {
            var p = new FakePort();
            p.Feed(Report(protocol, seq, "AMP", length, checksumDelta));
            // A single bad field is enough for the connection to report a receive failure instead
            // of returning text.
            Assert.Equal("Error: waiting for receive", FakePort.Attach(new Connection_USB(), p).Query("*IDN?"));
        }

        [Fact]
        public void QueryThatThrowsLeavesTheLock()
        {
            var p = new FakePort { Unplugged = true };
            var c = FakePort.Attach(new Connection_USB(), p);
            // The thrown read is caught and reported, and the next query must still succeed, so
            // the connection's lock was released; the sequence still advanced, so that reply
            // carries 2.
            Assert.Equal("Error: comms failure", c.Query("*IDN?"));
            p.Unplugged = false;
            p.Feed(Report(2, 2, "AMP"));
            Assert.Equal("AMP", c.Query("*IDN?"));
        }

        [Fact]
        public void CommandTextOver58IsNotSent()
        {
            var p = new FakePort();
            // 59 characters is one more than fits after the 7-byte header, so nothing is written.
            Assert.Equal("Error: sending", FakePort.Attach(new Connection_USB(), p).Query(new string('A', 59)));
            Assert.Empty(p.Written);
        }

        [Fact]
        public void UpdaterUSB32WithoutDevice()
        {
            var lbx = new ListBox();
            int detached = 0, enabled = 0;
            // With an empty device name, the constructor reports no device and calls the third
            // callback; starting the update must log the error and never call the first.
            var upd = new UpdaterUSB32("", lbx, new ProgressBar(), () => enabled++, () => { }, () => detached++);
            try
            {
                Assert.Equal("No device attached.", lbx.Items[0]);
                Assert.True(detached > 0);
                upd.UpdateStart();
                UpdaterTests.Pump(lbx, "Error USB Device not attached");
                UpdaterTests.Pump(lbx, null, 300);
                Assert.Equal(new[] { "No device attached.", "Error USB Device not attached" }, lbx.Items.Cast<string>());
                Assert.Equal(0, enabled);
            }
            finally { upd.Dispose(); }
        }
    }
}
