/*
 * Tests the RS-422 side of the updater: Connection_RS422's framing on a FakePort, the bounds
 * UpdaterRS422's nested BootloaderCommand enforces, and then the real link and the update steps
 * against the device on the serial port name. BOOTLOAD_LKWS puts the device in its bootloader, and
 * a RESET sent with QueryEx takes it out again, so each test leaves it in normal mode. RunUpdate
 * drives the steps through the Windows Forms message loop, answers the Open dialog with a
 * one-record hex file and collects the step messages from the list box. Flash reads raw flash back
 * to check what was programmed.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Sydelin.Tests
{
    /// <summary>Connection_RS422's frames, BootloaderCommand, and the RS-422 link and updater against the stand-in (run under stubs/with-amplifier.sh).</summary>
    public class UpdaterTests
    {
        const string Port = "/dev/ttyS_COM1";

        // Pumps the message loop until the list box holds `until` or `ms` pass.
        public static void Pump(ListBox lbx, string until, int ms = 60000)
        {
            // A null until waits the full time, so late messages have a chance to arrive.
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end && (until == null || !lbx.Items.Contains(until)))
            {
                // DoEvents lets queued UI messages, such as the dialog timer's ticks, run on this
                // thread while the test waits.
                Application.DoEvents();
                Thread.Sleep(2);
            }
        }

        [Theory]
        [InlineData("01 04 05 0F 02", "0F 0F 01 05 04 05 05 05 0F 02 E5 04")]
        [InlineData("FC", "0F 0F FC 05 04 04")]   // the checksum 04 is escaped too
        public void QueryExFramesAndUnescapes(string send, string frame)
        {
            var p = new FakePort();
            // The reply frame is queued before the call; QueryEx must strip its framing and
            // escapes and check its checksum to return the three payload bytes.
            p.Feed(FakePort.Hex("0F 0F 02 05 0F EF 04"));
            Assert.Equal(FakePort.Hex("02 0F EF"), FakePort.Attach(new Connection_RS422(), p).QueryEx(FakePort.Hex(send)));
            // The written frame must match byte for byte, escapes included.
            Assert.Equal(FakePort.Hex(frame), p.Written);
        }

        [Theory]
        [InlineData("0F 0F 02 05 0F EE 04")]   // bad checksum
        [InlineData("")]                       // timeout: no reply
        [InlineData("0F 0F 02 05")]            // timeout inside the frame
        public void QueryExRejectsReply(string reply)
        {
            var p = new FakePort();
            p.Feed(FakePort.Hex(reply));
            // A bad checksum, silence and a frame cut off by the timeout all give an empty array
            // rather than an exception.
            Assert.Empty(FakePort.Attach(new Connection_RS422(), p).QueryEx(FakePort.Hex("01 02")));
        }

        [Theory]
        [InlineData("DataLength", 257)]
        [InlineData("DataLength", -1)]
        [InlineData("Count", 256)]
        [InlineData("Count", -1)]
        [InlineData("Read", 3)]
        [InlineData("Read", 257)]
        [InlineData("get_Data", 1)]
        public void BootloaderCommandBounds(string member, int value)
        {
            // Each case passes a value outside what the member accepts; reflection wraps what is
            // thrown, and the inner exception must be a plain Exception.
            Type t = typeof(UpdaterRS422).GetNestedType("BootloaderCommand", BindingFlags.NonPublic);
            object cmd = Activator.CreateInstance(t, 0, 0, 0);
            var e = Assert.Throws<TargetInvocationException>(() =>
            {
                if (member == "Read") t.GetMethod("Read").Invoke(cmd, new object[] { new byte[value] });
                else if (member == "get_Data") t.GetMethod("get_Data").Invoke(cmd, new object[] { value });
                else t.GetProperty(member).SetValue(cmd, value);
            });
            Assert.Equal(typeof(Exception), e.InnerException.GetType());
        }

        [Fact]
        public void LinkQueryAndCommand()
        {
            var c = new Connection_RS422();
            // The open name may carry a description after the colon.
            Assert.Equal(ReturnCodes.S_FULL, c.Open(Port + ": amplifier"));
            Assert.DoesNotContain("Error", c.Query("*IDN?"));
            Assert.Equal("OK", c.Command("UNMUTE"));
            // An empty command gets its own error text.
            Assert.Equal("Error: empty string", c.Command(""));
            // The device answers OK and then switches to its bootloader.
            Assert.Equal("OK", c.Query("BOOTLOAD_LKWS"));
            Assert.Equal("Error: comms failure", c.Query("*IDN?"));   // silent: the bootloader ignores lines
            c.QueryEx(new byte[] { 9, 1, 0, 0, 0 });                   // RESET leaves the bootloader
            c.Close();
        }

        [Theory]
        [InlineData(":10100000404142434445464748494A4B4C4D4E4F69", "Query Successful|Load Failed: Checksum error in the hex file.")]
        [InlineData(":10900000404142434445464748494A4B4C4D4E4FE8", "Query Successful|Loading Hex File Complete|Erase Complete|Programming Complete|Verify Failed")]   // past the stand-in's 32 KB flash
        public void UpdateStartRunsTheSteps(string record, string steps)
        {
            var lbx = new ListBox();
            var upd = InBootloader(lbx);
            string[] expected = steps.Split('|');
            try
            {
                // The first record's checksum byte is one off the good record used later, so
                // loading stops after the query; the second record at 0x9000 loads fine but fails
                // verify. The last expected step is also where RunUpdate stops pumping.
                Assert.Equal(expected, RunUpdate(record, lbx, upd.UpdateStart, expected.Last()));
            }
            finally
            {
                upd.Dispose();   // its worker thread would otherwise keep the runner alive
            }
            var c = new Connection_RS422();
            c.Open(Port);
            // InBootloader left the device in its bootloader; this RESET returns it to normal mode
            // for the next test.
            c.QueryEx(new byte[] { 9, 1, 0, 0, 0 });   // RESET leaves the bootloader
            c.Close();
        }

        /// <summary>Puts the stand-in in its bootloader and makes an updater for it.</summary>
        static UpdaterRS422 InBootloader(ListBox lbx)
        {
            // Only the mode change is needed here; the connection is closed before the updater is
            // built on the same port name.
            var c = new Connection_RS422();
            c.Open(Port);
            c.Query("BOOTLOAD_LKWS");
            c.Close();
            return new UpdaterRS422(Port, lbx, new ProgressBar(), () => { }, () => { }, () => { });
        }

        [Fact]
        public void StepsProgramOnlyTheLastFileAndNotTheBootloaderArea()
        {
            var lbx = new ListBox();
            var upd = InBootloader(lbx);
            try
            {
                // The steps run one at a time, each pumped until its own message, instead of
                // through UpdateStart.
                RunUpdate("", lbx, () => upd.QueryStart(), "Query Successful");
                // This record holds 16 bytes at 0x1000 with a good checksum; it is loaded and then
                // replaced by the next file before programming.
                RunUpdate(":10100000404142434445464748494A4B4C4D4E4F68", lbx, () => upd.OpenHexFile(), "Loading Hex File Complete");
                // Clearing the list makes the second load wait for its own completion message, not
                // the first one's.
                lbx.Items.Clear();
                // the second file: data in the last block below 2048, the bootloader's own
                RunUpdate(":1007F000404142434445464748494A4B4C4D4E4F81", lbx, () => upd.OpenHexFile(), "Loading Hex File Complete");
                RunUpdate("", lbx, () => upd.EraseDevice(), "Erase Complete");
                // ProgramVerify logs Programming Complete before Verify completed ok.
                Assert.Contains("Programming Complete", RunUpdate("", lbx, () => upd.ProgramVerify(), "Verify completed ok"));
            }
            finally
            {
                upd.Dispose();
            }
            // Both regions still read as erased 0xFF: the file at 0x1000 was replaced before
            // programming, and the second file's data lies in the bootloader's area, which is not
            // programmed.
            Assert.All(Flash(0x1000, 16), b => Assert.Equal(0xFF, b));
            Assert.All(Flash(0x7F0, 16), b => Assert.Equal(0xFF, b));
        }

        /// <summary>Runs start() with a hex file of the one record, playing the user in the Open dialog, until
        /// the list box shows the last step; returns the steps shown.</summary>
        public static string[] RunUpdate(string record, ListBox lbx, Action start, string last)
        {
            // Only these known step messages are returned, so other lines the updater logs do not
            // affect the comparison.
            string[] all = "Query Successful|Loading Hex File Complete|Erase Complete|Programming Complete|Verify completed ok|Device Successfully Reset|Load Failed: Checksum error in the hex file.|Verify Failed".Split('|');
            string file = Path.Combine(Path.GetTempPath(), "sydelin-test.hex");
            // The record is followed by the Intel HEX end-of-file record; an empty record leaves a
            // blank first line.
            File.WriteAllLines(file, new[] { record, ":00000001FF" });
            // A Forms timer ticks on the UI thread, so it fires while start or Pump process
            // messages, including inside a modal dialog's own loop.
            var dialog = new System.Windows.Forms.Timer { Interval = 50 };
            dialog.Tick += (s, e) =>   // plays the user in the Open dialog
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    var controls = Descendants(f).ToList();
                    // The file name box is the editable ComboBox; forms without both it and an
                    // Open button are skipped.
                    var name = controls.OfType<ComboBox>().FirstOrDefault(x => x.DropDownStyle == ComboBoxStyle.DropDown);
                    var open = controls.OfType<Button>().FirstOrDefault(x => x.Text.Contains("Open"));
                    if (name == null || open == null) continue;
                    name.Text = file;
                    open.PerformClick();
                }
            };
            dialog.Start();
            try
            {
                start();
                Pump(lbx, last);
                Pump(lbx, null, 1500);
                // Items become strings and are filtered to the known steps, keeping the order they
                // were shown in.
                return lbx.Items.Cast<object>().Select(i => i.ToString()).Where(all.Contains).ToArray();
            }
            finally
            {
                dialog.Dispose();
            }
        }

        /// <summary>Reads n bytes of the stand-in's flash at address over the RS-422 link, and leaves the bootloader.</summary>
        public static byte[] Flash(int address, int n)
        {
            var c = new Connection_RS422();
            c.Open(Port);
            c.Query("BOOTLOAD_LKWS");
            // The read request gives the count and then the address as three bytes, low byte
            // first; the first five reply bytes are skipped and the next n kept.
            byte[] r = c.QueryEx(new byte[] { 1, (byte)n, (byte)address, (byte)(address >> 8), (byte)(address >> 16) }).Skip(5).Take(n).ToArray();
            // Leaves the bootloader again so later tests find the device in normal mode.
            c.QueryEx(new byte[] { 9, 1, 0, 0, 0 });
            c.Close();
            return r;
        }

        static System.Collections.Generic.IEnumerable<Control> Descendants(Control c)
        {
            // Walks depth-first, parent before children, so controls nested inside the dialog's
            // containers are found too.
            foreach (Control k in c.Controls)
            {
                yield return k;
                foreach (Control d in Descendants(k)) yield return d;
            }
        }
    }
}
