using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Sydelin;
using Xunit;
using S = AmplifierControl.Properties.Settings;

namespace AmplifierControl.Tests
{
    /// <summary>
    /// Reflection helpers to reach the form's and the amplifier's private fields, methods and
    /// handlers.
    /// </summary>
    static class Priv
    {
        /// <summary>
        /// One flag set covers public and private, instance and static, so every lookup below needs
        /// only a name.
        /// </summary>
        const BindingFlags All = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

        /// <summary>
        /// GetField gives null for an unknown name, so a misspelt field fails here with a
        /// NullReferenceException.
        /// </summary>
        public static T Get<T>(this object o, string name) => (T)o.GetType().GetField(name, All).GetValue(o);

        /// <summary>
        /// A Type as the target calls a static method of that type with a null instance; any other
        /// object calls the method on its runtime type.
        /// </summary>
        public static object Call(this object o, string name, params object[] args) =>
            (o as Type ?? o.GetType()).GetMethod(name, All).Invoke(o is Type ? null : o, args);

        /// <summary>Puts a Connection in place of an Amplifier's own.</summary>
        public static Amplifier With(this Amplifier amp, Connection c)
        {
            // The field is looked up on Instrument itself, because GetField on a derived type does
            // not return a base class's private fields.
            typeof(Instrument).GetField("conn", All).SetValue(amp, c);
            return amp;
        }
    }

    /// <summary>Answers queries from a table; anything else is an unknown command.</summary>
    class Scripted : Connection_Default
    {
        /// <summary>
        /// Object initializers such as R = { [...] = ... } add to this dictionary rather than
        /// replace it, so the self-test answer stays unless overwritten.
        /// </summary>
        public Dictionary<string, string> R = new Dictionary<string, string> { ["*TST?"] = "1" };
        /// <summary>
        /// Every query is recorded in order, so tests can count how often the form asked each one.
        /// </summary>
        public List<string> Asked = new List<string>();
        public override string Query(string s) { Asked.Add(s); return R.TryGetValue(s, out var r) ? r : "Error: UNRECOGNISED COMMAND"; }
    }

    /// <summary>
    /// The jobs of Form1, driven through its load, buttons and handlers against the amplifier stand-in
    /// (run under stubs/with-amplifier.sh). A second link, probe, sees what the form did to the stand-in.
    /// </summary>
    public class FormJobs : IDisposable
    {
        /// <summary>
        /// The list entry for the AmpSim process that ChooseOwn starts.
        /// </summary>
        const string Own = "TCP_127.0.0.2:9761";
        Form1 form;
        Process sim;
        readonly Amplifier probe = new Amplifier();

        public FormJobs()
        {
            Assert.Equal(ReturnCodes.S_FULL, probe.Open("TCP_127.0.9.1:9761"));
            probe.Command("UNMUTE");
            probe.Command("UNLOCK");
        }

        public void Dispose()
        {
            // Runs after each test; a test that kills its own simulator sets sim to null first, so
            // it isn't killed twice.
            probe.Close();
            if (sim != null) { sim.Kill(); sim.WaitForExit(); }
        }

        /// <summary>Runs a job on a thread of its own (FormLoad names its thread once) and closes the form there.</summary>
        void Job(Action body)
        {
            // The job's exception is carried back to the test thread; a failure while closing is
            // reported only if the body itself succeeded.
            Exception err = null;
            var t = new Thread(() =>
            {
                try { body(); } catch (Exception e) { err = e; }
                // The form is closed on the thread that created it, since WinForms controls belong
                // to their creating thread.
                try { form?.Close(); } catch (Exception e) { err = err ?? e; }
            });
            // WinForms needs a single-threaded apartment.
            t.SetApartmentState(ApartmentState.STA);
            // A background thread can't keep the test process alive if the job hangs past the
            // two-minute join.
            t.IsBackground = true;
            t.Start();
            Assert.True(t.Join(120000), "the job hung");
            // Rethrown with its original stack trace rather than wrapped.
            if (err != null) System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw();
        }

        Form1 Start(bool stopOnErrors = false)
        {
            // Written before the form is built, because Show runs the load, which reads them: the
            // first test expects the window at (30, 40).
            S.Default.WindowX = 30;
            S.Default.WindowY = 40;
            S.Default.StopOnErrors = stopOnErrors;
            S.Default.UpdateRate = 100;
            S.Default.AmpBoardId = "";
            form = new Form1();
            form.Show();
            return form;
        }

        /// <summary>A stand-in of this test's own on 127.0.0.2, listed and chosen.</summary>
        void ChooseOwn(bool gsi)
        {
            // The simulator is found five folders above the test assembly, then started under
            // mono.
            string exe = Path.Combine(Path.GetDirectoryName(new Uri(typeof(FormJobs).Assembly.CodeBase).LocalPath), "../../../../../stubs/AmpSim/bin/Debug/net48/AmpSim.exe");
            // --gsi makes the simulator report a GSI type; the last argument is the address it
            // listens on.
            sim = Process.Start(new ProcessStartInfo("mono", $"\"{exe}\" {(gsi ? "--gsi " : "")}127.0.0.2") { UseShellExecute = false });
            // Waits until the simulator accepts connections before the form tries to open it.
            Until(() => { try { new TcpClient("127.0.0.2", 9761).Close(); return true; } catch (SocketException) { return false; } });
            // The device list was filled when the form loaded, before this simulator existed, so
            // its entry is added by hand.
            form.lbxAmpDevice.Items.Add(Own);
            Choose(Own);
        }

        /// <summary>
        /// Entries read "address: identity", so a prefix of the address picks one; First throws if
        /// none matches. Setting SelectedItem runs the form's selection handler at once, which
        /// connects.
        /// </summary>
        void Choose(string prefix) =>
            form.lbxAmpDevice.SelectedItem = form.lbxAmpDevice.Items.Cast<string>().First(s => s.StartsWith(prefix));

        /// <summary>
        /// Selecting a tab runs the form's tab-change handling, which the auto and panel tests rely
        /// on to start their polling.
        /// </summary>
        void Tab(string name) => form.tcAmpMode.SelectedTab = form.tcAmpMode.TabPages[name];

        /// <summary>Waits for the auto thread, pumping: it runs each pass on this, the form's, thread.</summary>
        static void Until(Func<bool> ok)
        {
            var sw = Stopwatch.StartNew();
            // Checks every 20 ms for up to 20 s, with DoEvents letting work posted to this thread
            // run; the final assert tests once more, so a condition met on the last pass still
            // passes.
            while (!ok() && sw.ElapsedMilliseconds < 20000) { Application.DoEvents(); Thread.Sleep(20); }
            Assert.True(ok());
        }

        static HelpForm Help(Button b)
        {
            // The click shows the help window without blocking, and Single fails unless exactly
            // one is open; the closed form is returned so the caller can read its text.
            b.PerformClick();
            var h = Application.OpenForms.OfType<HelpForm>().Single();
            h.Close();
            return h;
        }

        [Fact]
        public void StartRestoresSettingsScansAndShowsAbout()
        {
            Job(() =>
            {
                // Saved stop-on-errors true must come back as the checked auto-error box.
                Start(stopOnErrors: true);
                Assert.Equal(new Point(30, 40), form.Location);
                Assert.Equal(16, form.Icon.Width);
                Assert.True(form.cbxAmpAutoErrorBehaviour.Checked);
                // The load scans for devices and lists each as address plus identity reply, for
                // TCP and for the GPIB board 0, address 1.
                var items = form.lbxAmpDevice.Items.Cast<string>().ToList();
                Assert.Contains("TCP_127.0.9.1:9761: AmpSim,AMP100,0,1.0", items);
                Assert.Contains("GPIB.0.1: AmpSim,AMP100,0,1.0", items);
                // the entry assembly's, here the test runner's (or, with app domains, none: then AmplifierControl's)
                Assert.Matches(@"^V \d+\.\d+", form.Get<Label>("lblAboutVersion").Text);
                Assert.NotEmpty(form.Get<Label>("lblAboutCompany").Text);
                Assert.NotEmpty(form.Get<Label>("lblAboutProduct").Text);
                Assert.Matches(@"^\d{4}-\d\d-\d\d$", form.Get<Label>("lblAboutDate").Text);
            });
        }

        [Fact]
        public void ChooseDeviceConnectsAndGpibClears()
        {
            Job(() =>
            {
                Start();
                Choose("TCP_127.0.9.1");
                // Light green marks a working connection.
                Assert.Equal(Color.LightGreen, form.lbxAmpDevice.BackColor);
                Assert.True(form.btnAmpIdentify.Enabled);
                Assert.False(form.btnAmpSDC.Visible);

                form.lbxAmpDevice.Items.Add("TCP_127.0.9.9:9761");
                Choose("TCP_127.0.9.9");
                Assert.Equal("[not connected]", form.tbxAmpResponse.Text);
                Assert.False(form.btnAmpIdentify.Enabled);

                // The GPIB entry shows the bus-only controls that stay hidden for a TCP device.
                Choose("GPIB.0.1");
                Tab("tabAmpManual");
                Assert.Equal(Color.LightGreen, form.lbxAmpDevice.BackColor);
                Assert.True(form.btnAmpSDC.Visible && form.btnAmpIFC.Visible && form.tbxAmpStatus.Visible);
                foreach (var b in new[] { form.btnAmpSDC, form.btnAmpIFC })
                {
                    form.tbxAmpResponse.Text = "x";
                    b.PerformClick();
                    Assert.Equal("", form.tbxAmpResponse.Text);     // "" = done, else "Error: ..."
                }
                // The status box is filled later, so it is waited for rather than read at once.
                Until(() => form.tbxAmpStatus.Text != "" && !form.tbxAmpStatus.Text.StartsWith("Error"));
            });
        }

        [Fact]
        public void ManualQueriesCommandsAndHelp()
        {
            Job(() =>
            {
                Start();
                Choose("TCP_127.0.9.1");
                Tab("tabAmpManual");
                form.btnAmpIdentify.PerformClick();
                Assert.Equal("AmpSim,AMP100,0,1.0", form.tbxAmpResponse.Text);
                // Each query button must give a non-empty reply that isn't an error; the button's
                // name in the message tells which one failed.
                foreach (var b in new[] { form.btnAmpType, form.btnAmpUptime, form.btnAmpRuntime, form.btnAmpTemp, form.btnAmpSupplyA,
                                          form.btnAmpSupplyB, form.btnAmpSupplyC, form.btnAmpPower, form.btnAmpReflected, form.btnAmpOper,
                                          form.btnAmpFault, form.btnAmpInterlock, form.btnAmpSerialPoll, form.btnAmpLockedGet, form.btnAmpStartupStateGet })
                {
                    form.tbxAmpResponse.Text = "";
                    b.PerformClick();
                    Assert.True(form.tbxAmpResponse.Text != "" && !form.tbxAmpResponse.Text.StartsWith("Error"), b.Name + ": " + form.tbxAmpResponse.Text);
                }
                Assert.False(form.btnAmpGsiFLoc.Visible);

                form.btnAmpMute.PerformClick();
                Assert.Equal("0", probe.Operate);
                form.btnAmpUnmute.PerformClick();
                Assert.Equal("1", probe.Operate);
                form.btnAmpStandby2.PerformClick();
                Assert.Equal("0", probe.Operate);
                form.btnAmpLock.PerformClick();
                Assert.Equal("1", probe.Locked);
                form.btnAmpUnlock.PerformClick();
                Assert.Equal("0", probe.Locked);

                // Ticking the box sends the boot-state command at once, with no button press.
                form.cbxAmpStartupState.Checked = true;
                Assert.Equal("1", probe.BootState);
                form.cbxAmpStartupState.Checked = false;
                Assert.Equal("0", probe.BootState);
                form.tbxAmpManualCustom.Text = "GPIB_ADDR?";
                form.btnAmpManualCustom.PerformClick();
                Assert.Equal("1", form.tbxAmpResponse.Text);
                form.tbxAmpManualCustom.Text = "*TST?";
                // Called by reflection with a carriage return, the key press that sends the custom
                // command.
                form.Call("tbxAmpManualCustom_KeyPress", form.tbxAmpManualCustom, new KeyPressEventArgs('\r'));
                Assert.Equal("1", form.tbxAmpResponse.Text);
                form.cbxAmpWaitSRQ.Checked = true;
                Assert.True(form.Get<Amplifier>("amp").WaitSRQ);
                form.cbxAmpGpibMode.Checked = true;
                Assert.Equal("1", probe.GpibMode);
                form.cbxAmpGpibMode.Checked = false;
                Assert.Equal("0", probe.GpibMode);

                Assert.Equal("*IDN? - identification: maker,model,serial,version", Help(form.btnHelp).tbxResponse.Lines[0]);
                Assert.Contains("BOOTLOAD_LKWS", Help(form.btnHelpList).tbxResponse.Lines);
                Assert.Equal("SCALE_FWD_OPW x - forward scale", Help(form.btnHelpInternal).tbxResponse.Lines[0]);
                form.Call("ListTypes", form.btnAmpList, EventArgs.Empty);     // the debug tab's list (the start drops that tab)
                Assert.Contains("Identification, ", form.tbxAmpList.Text);
            });
        }

        [Fact]
        public void ManualTypeShowsGsiButtons()
        {
            Job(() =>
            {
                Start();
                ChooseOwn(gsi: true);
                Tab("tabAmpManual");
                // A --gsi simulator reports a GSI type, which swaps the standard supply buttons
                // for the GSI ones.
                form.btnAmpType.PerformClick();
                Assert.Equal("AMP, GSI, 1", form.tbxAmpResponse.Text);
                Assert.True(form.btnAmpGsiFLoc.Visible && form.btnAmpGsiFTrip.Visible && form.btnAmpGsiStatus.Visible);
                Assert.False(form.btnAmpSupplyA.Visible);
                form.btnAmpGsiStatus.PerformClick();
                Assert.Equal("OPERATE", form.tbxAmpResponse.Text);
            });
        }

        [Fact]
        public void AutoPollsCountsErrorsStopsAndSavesRate()
        {
            Job(() =>
            {
                Start();
                ChooseOwn(gsi: false);
                Tab("tabAmpAuto");
                // The auto tab's polling fills identity and operate state with no clicks.
                Until(() => form.tbxAmpIdentify.Text == "AmpSim,AMP100,0,1.0" && form.cbxAmpOperate.Checked);
                Assert.Equal("0", form.tbxAmpErrorCount.Text);
                // Changing the rate is saved to the settings at once.
                form.nudAmpUpdateTime.Value = 200;
                Assert.Equal(200, S.Default.UpdateRate);

                // Once the simulator dies every poll fails and the error count rises; turning on
                // stop-on-errors then makes the form drop the device, restoring the list colour
                // and disabling its buttons.
                sim.Kill();
                sim.WaitForExit();
                Until(() => form.tbxAmpErrorCount.Text != "0");
                form.cbxAmpAutoErrorBehaviour.Checked = true;
                Until(() => form.lbxAmpDevice.BackColor == SystemColors.Control && !form.btnAmpIdentify.Enabled);
                // Already killed, so Dispose must not kill it again.
                sim = null;

                form.Close();
                form = null;
                // Reload rereads the persisted settings, so the rate must have been saved, not
                // just held in memory.
                S.Default.Reload();
                Assert.Equal(200, S.Default.UpdateRate);
            });
        }

        [Fact]
        public void AutoSkipsUnsupportedQueriesAndWritesOnTheFormsThread()
        {
            Job(() =>
            {
                Start();
                Choose("TCP_127.0.9.1");
                // Only the self-test and POWER? are answered; *IDN? gets the unknown-command
                // error.
                var conn = new Scripted { R = { ["*TST?"] = "1", ["POWER?"] = "12.5" } };
                // Swapped after Choose, so the form connected over the real link first.
                form.Get<Amplifier>("amp").With(conn);
                Thread writer = null;
                form.tbxAmpPower.TextChanged += (s, e) => writer = Thread.CurrentThread;
                Tab("tabAmpAuto");
                // At least three POWER? queries means at least three polling passes.
                Until(() => conn.Asked.Count(q => q == "POWER?") >= 3);
                Assert.Equal(1, conn.Asked.Count(q => q == "*IDN?"));     // unsupported: asked once only
                // The text box changed on the job's thread, which owns the form.
                Assert.Same(Thread.CurrentThread, writer);
            });
        }

        [Fact]
        public void FrontPanelShowsDisplayLedsKeysAndMaker()
        {
            Job(() =>
            {
                Start();
                Choose("TCP_127.0.9.1");
                Tab("tabAmpPanel");
                Until(() => form.Get<string>("panelmodel") == "AMP100" && form.pbxAmpDisplay.Visible);
                Assert.Equal("AmpSim", form.Get<string>("panelmanuf"));
                // Non-empty rectangles are lit display pixels.
                Assert.Contains(form.Get<Rectangle[]>("litpixels"), r => !r.IsEmpty);

                form.btnAmpPanel1.PerformClick();
                // Cloned, because the next read of probe.Display may not be a new array.
                byte[] page1 = (byte[])probe.Display.Clone();
                form.btnAmpPanel4.PerformClick();
                Assert.NotEqual(page1, probe.Display);
                form.btnAmpPanel1.PerformClick();

                form.Call("FrontPanelButton_Click", form.pbxAmpButton, EventArgs.Empty);
                Assert.True(probe.RemoteLeds.Standby);
                Until(() => form.Get<bool>("button_lit"));
                // Locked through probe, the form's next poll must show the local LED.
                probe.Command("LOCK");
                Until(() => form.Get<Amplifier.Leds>("leds").Local);
            });
        }

        [Fact]
        public void FrontPanelShowsCheckerboardWithoutDisplay()
        {
            Job(() =>
            {
                Start();
                Choose("TCP_127.0.9.1");
                // A display-buffer error with a standard type must give the fallback pattern.
                form.Get<Amplifier>("amp").With(new Scripted { R = { ["*TST?"] = "1", ["TYPE?"] = "AMP, STD, 1", ["DISP_BUF"] = "Error: busy" } });
                Tab("tabAmpPanel");
                // The field is null until the first panel pass, hence the null-conditional; 2048
                // is the count of lit pixels the fallback pattern must give.
                Until(() => form.Get<Rectangle[]>("litpixels")?.Count(r => !r.IsEmpty) == 2048);
            });
        }

        [Fact]
        public void FrontPanelShowsGsiPanel()
        {
            Job(() =>
            {
                Start();
                ChooseOwn(gsi: true);
                Tab("tabAmpPanel");
                // A GSI amplifier gets its own panel picture instead of the pixel display.
                Until(() => form.pbxAmpGsiPanel.Visible && form.Get<string>("panelmodel") == "GSI100");
                Assert.False(form.pbxAmpDisplay.Visible);
            });
        }

        [Fact]
        public void UpdateWithoutDeviceLogsNoDevice()
        {
            Job(() =>
            {
                Start();
                Tab("tabAmpUpdate");
                // No device has been chosen, so the update only logs that none is attached.
                Assert.Null(form.lbxAmpDevice.SelectedItem);
                form.btnAmpUpdate.PerformClick();
                Assert.Contains(form.lbxAmpUpdateListbox.Items.Cast<object>(), i => i.ToString().Contains("No device attached"));
            });
        }

        [Fact]
        public void UpdateOnRs422EntryProgramsTheAmplifier()
        {
            Job(() =>
            {
                Start();
                Choose("/dev/ttyS_COM1");
                Tab("tabAmpUpdate");
                // A single Intel HEX record: 16 data bytes, 0x40 to 0x4F, at address 0x1000; the
                // messages must appear in this order.
                Assert.Equal("Query Successful|Loading Hex File Complete|Erase Complete|Programming Complete|Verify completed ok|Device Successfully Reset".Split('|'),
                    Sydelin.Tests.UpdaterTests.RunUpdate(":10100000404142434445464748494A4B4C4D4E4F68", form.lbxAmpUpdateListbox, form.btnAmpUpdate.PerformClick, "Device Successfully Reset"));
                form.lbxAmpDevice.Items.Add("TCP_127.0.9.9:9761");      // neither USB nor COM: no updater, and not the old one
                Choose("TCP_127.0.9.9");
                form.btnAmpUpdate.PerformClick();
                // After a failed start the form holds no updater, so Stop has nothing to stop.
                Assert.Null(form.Get<Updater>("upd"));
                form.btnAmpUpdateStop.PerformClick();
                // The programmed bytes stay in the emulated flash after Stop.
                Assert.Equal(Enumerable.Range(0x40, 16).Select(i => (byte)i), Sydelin.Tests.UpdaterTests.Flash(0x1000, 16));
            });
        }

        [Fact]
        public void CloseSavesPositionAndStopOnErrors()
        {
            Job(() =>
            {
                Start();
                // Both are changed after load, so only the close can have saved them, which Reload
                // then proves.
                form.Location = new Point(55, 66);
                form.cbxAmpAutoErrorBehaviour.Checked = true;
                form.Close();
                form = null;
                S.Default.Reload();
                Assert.Equal(55, S.Default.WindowX);
                Assert.Equal(66, S.Default.WindowY);
                Assert.True(S.Default.StopOnErrors);
            });
        }
    }
}
