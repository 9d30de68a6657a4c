/*
 * Polls an amplifier in the background and draws its front panel on the form. AutoRead runs on a
 * worker thread and, depending on AmpMode, marshals AutoReadText or AutoReadPanel onto the UI
 * thread with Invoke, then sleeps for the configured update rate. Text mode walks a list of Query
 * structs; each sends one query or calls a delegate, and writes the reply into a TextBox, a
 * CheckBox or an LED array. Panel mode chooses a standard or GSI layout. The readers store pixel
 * rectangles, LED flags and the button state in form fields, then Invalidate controls so the Paint
 * handlers redraw from those fields. A failed pass stops the loop only when the error-behaviour
 * checkbox is checked.
 */
using NationalInstruments;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO.Ports;
using System.Linq;
using System.Reflection;
using System.Runtime;
using System.Security.Policy;
using System.Threading;
using System.Windows.Forms;
using Sydelin;

using pr = AmplifierControl.Properties;

namespace AmplifierControl {
    public partial class Form1 : Form {
        /// <summary>
        /// One auto-update entry. It pairs an output control with the source of its reply: a
        /// delegate, a fixed query string, or the text of an input TextBox. Because it is a struct,
        /// the enabled flag lives in each copy, so a caller must store the copy back into the list
        /// after Update.
        /// </summary>
        private struct Query {
            // a query to a gpib device for auto update

            private bool enabled;
            /// <summary>
            /// Receives the reply. Its exact runtime type decides how the reply is shown.
            /// </summary>
            private readonly Control c_out;
            /// <summary>
            /// Used as the query source only when both this and c_out are TextBoxes. Its text is
            /// read again on every update.
            /// </summary>
            private readonly Control c_in;
            private readonly string querystring;
            private readonly DelegateFunc queryfunc;
            /// <summary>
            /// Only read for PictureBox outputs, where it must be the bool array that the reply is
            /// unpacked into.
            /// </summary>
            private readonly object out_vars;

            /// <summary>
            /// Every other overload chains here, so all readonly fields get assigned and each entry
            /// starts enabled.
            /// </summary>
            public Query(Control ctrl_out)
            {
                c_in = null;
                out_vars = null;
                queryfunc = null;
                querystring = null;
                c_out = ctrl_out;
                enabled = true;
            }

            public Query(Control ctrl_out, DelegateFunc func) : this(ctrl_out)
            {
                queryfunc = func;
            }

            public Query(Control ctrl_out, string str) : this(ctrl_out)
            {
                querystring = str;
            }

            public Query(Control ctrl_out, Control ctrl_in) : this(ctrl_out)
            {
                c_in = ctrl_in;
            }

            /// <summary>
            /// Used for PictureBox LED entries: the reply to str is unpacked into the array passed
            /// as vars.
            /// </summary>
            public Query(Control ctrl_out, string str, object vars) : this(ctrl_out)
            {
                querystring = str;
                out_vars = vars;
            }

            /// <summary>
            /// Returns true when the polling pass may go on. That covers a disabled entry, an
            /// unsupported command and a no-listener reply. Any other reply starting with "Error:"
            /// returns false. The source is chosen in a fixed order: the delegate first, then the
            /// input TextBox pair, then the fixed query string.
            /// </summary>
            public bool Update(Amplifier amp)
            {
                string resp;

                if (!enabled) return true;

                if (queryfunc != null)
                    resp = queryfunc();
                else
                if (c_out is TextBox && c_in is TextBox) {
                    // An empty input box sends nothing and gives an empty reply, so the output box
                    // is cleared.
                    if (!String.IsNullOrEmpty(c_in.Text))
                        resp = amp.Query(c_in.Text);
                    else
                        resp = "";
                } else
                    resp = amp.Query(querystring);

                // Error replies never reach the output control, so the control keeps its last good
                // value.
                if (resp.StartsWith("Error:")) {
                    // GPIB errors, see the system user manual
                    if (resp.StartsWith("Error: UNRECOGNISED COMMAND")) {
                        // unsupported query
                        enabled = false;
                        // Only the constructor sets enabled, so from now on this entry returns
                        // true at once on every pass and is never queried again.
                        return true;
                    } else
                    if (resp.StartsWith("Error: No Listeners on the GPIB")) {
                        // the amp said it wasn't really there anyway
                        Console.WriteLine(querystring + " : " + resp);
                        // Logged to the console and treated as success, so the remaining entries
                        // still run.
                        return true;
                    }
                    // some kind of other error, maybe switching in and out of sleep mode
                    return false;
                }

                // GetType is compared exactly, so a subclass of TextBox or CheckBox would fall
                // through and show nothing.
                if (c_out.GetType() == typeof(TextBox)) {
                    c_out.Text = resp;
                } else if (c_out.GetType() == typeof(CheckBox)) {
                    // Only the exact replies "0" and "1" set the box. Anything else, such as "ON"
                    // or "1 " with a trailing space, greys the box out.
                    if (resp == "0") {
                        ((CheckBox)c_out).Checked = false;
                        c_out.Enabled = true;
                    } else if (resp == "1") {
                        ((CheckBox)c_out).Checked = true;
                        c_out.Enabled = true;
                    } else {
                        // query was not supported
                        c_out.Enabled = false;
                    }
                } else if (c_out.GetType() == typeof(PictureBox)) {
                    // autoquery led array, update to match.
                    bool[] leds = (bool[])out_vars;
                    // Fills the shared array (led_current or led_latches) in place. Invalidate
                    // then makes AutoLeds_Paint draw from it.
                    AutoLeds_Update(resp, leds);
                    ((PictureBox)c_out).Invalidate();
                }

                return true;
            }
        }

        /// <summary>
        /// Signature for the entries that take their reply from a method call, such as
        /// amp.SerialPoll.
        /// </summary>
        public delegate string DelegateFunc();

        public delegate void NotifyServiceRequest(string status);

        /// <summary>
        /// Chooses what AutoRead does on each loop: MODE_MANUAL sleeps until interrupted, MODE_TEXT
        /// runs AutoReadText and MODE_PANEL runs AutoReadPanel.
        /// </summary>
        private enum AmpModeEnum {
            MODE_MANUAL,
            MODE_TEXT,
            MODE_PANEL
        } // end of enum AmpModeEnum  

        /// <summary>
        /// Runs one text-mode pass on the UI thread. On the first call it builds the entry list and
        /// resets the error count. Each pass then updates every entry in list order and stops at
        /// the first failure.
        /// </summary>
        private bool AutoReadText()
        {
            string AmpType = "";
            // The list is built once. Later passes reuse it, so disabled entries stay disabled for
            // as long as the list exists.
            if (autoQueries == null) {
                // add in order of display, the queries to be handled
                autoQueries = new List<Query>();
                // Entries are queried in this order, and a failure skips every entry after it for
                // the rest of the pass.
                autoQueries.Add(new Query(tbxAmpIdentify, "*IDN?"));
                autoQueries.Add(new Query(tbxAmpPower, "POWER?"));
                autoQueries.Add(new Query(tbxAmpReflected, "REFLECTED?"));
                autoQueries.Add(new Query(tbxAmpUptime, "UPTIME?"));
                autoQueries.Add(new Query(tbxAmpRuntime, "RUNTIME?"));
                autoQueries.Add(new Query(tbxAmpTemperature, "TEMP?"));
                autoQueries.Add(new Query(cbxAmpOperate, "OPERATE?"));
                autoQueries.Add(new Query(cbxAmpFault, "FAULT?"));
                autoQueries.Add(new Query(cbxAmpInterlock, "INTERLOCK?"));
                autoQueries.Add(new Query(cbxAmpLocked, "LOCKED?"));
                // Uses the delegate path, so this box shows whatever amp.SerialPoll returns rather
                // than a query reply.
                autoQueries.Add(new Query(tbxAmpSerPoll, new DelegateFunc(amp.SerialPoll)));
                // The query text comes from tbxAmpCustomAutoQuery on each pass, so an edit takes
                // effect on the next pass.
                autoQueries.Add(new Query(tbxAmpCustomAuto, tbxAmpCustomAutoQuery));

                // init error count again
                ErrorCount = 0;
                tbxAmpErrorCount.Text = ErrorCount.ToString();

                AmpType = amp.Type;
                // Compares against the exact string "Error: Not Connected". Any other type string
                // is checked for the GSI marker.
                if (AmpType != "Error: Not Connected") {
                    amp_type_gsi = false;
                    try {
                        // The type string is split on commas and the second field is checked. For
                        // "ACME,GSI-500,1,2", field "GSI-500" contains GSI. A string with no comma
                        // throws IndexOutOfRangeException, and the empty catch leaves amp_type_gsi
                        // false.
                        if (AmpType.Split(',')[1].Contains("GSI")) {
                            amp_type_gsi = true;
                            // Both entries write to the same picture box but unpack into separate
                            // arrays, which DrawStatusGsi combines per LED.
                            autoQueries.Add(new Query(pbxAmpStatusPicture, "F_STATE?", led_current));
                            autoQueries.Add(new Query(pbxAmpStatusPicture, "F_TRIP?", led_latches));
                            // These add second entries for the power and reflected boxes, so on a
                            // GSI amp their text ends each pass as the F_LOC? and F_TRIP? replies.
                            // That matches the labels AutoReadSetControls sets for type 2.
                            autoQueries.Add(new Query(tbxAmpPower, "F_LOC?"));
                            autoQueries.Add(new Query(tbxAmpReflected, "F_TRIP?"));
                        }
                    } catch { }
                }
            }

            // do a serial poll every second, otherwise preserve the status
            if ((serPollTime * (pr.Settings.Default.UpdateRate + 100)) >= 1000) {
                // Resets the status colours once serPollTime * (UpdateRate + 100) reaches 1000.
                // For example, with UpdateRate 400 each count is worth 500, so the reset happens
                // from the second count onward. This method never lowers serPollTime, so after
                // that the reset runs on every pass.
                tbxAmpStatus.ForeColor = Color.Black;
                tbxAmpStatus.BackColor = Color.White;
            } else {
                serPollTime++;
            }

            for (int i = 0; i < autoQueries.Count; i++) {
                Query q = autoQueries[i];      // a copy: Query is a struct, so store back what Update changes
                bool ok = q.Update(amp);
                autoQueries[i] = q;
                // The first failing entry ends the loop through the break below, so later entries
                // keep last pass's values.
                if (!ok) {
                    // When checked, disconnect and drop to manual mode. AutoRead then sleeps in
                    // its default case until interrupted.
                    if (cbxAmpAutoErrorBehaviour.Checked) {
                        amp.Close();
                        lbxAmpDevice.BackColor = SystemColors.Control;
                        AmpMode = AmpModeEnum.MODE_MANUAL;
                        AmpConnectui(false);
                    } else {
                        // When unchecked, count the error and pause 100 ms. This runs on the UI
                        // thread through Invoke, so the form is blocked for that time.
                        ErrorCount++;
                        try {
                            Thread.Sleep(100);
                            if (cbxAmpAutoErrorBehaviour.Checked)
                                return false;
                        } catch (ThreadInterruptedException w) {
                            FormDebug("AutoQuery", w);
                        }
                    }
                    break;
                }
            }
            // Shown after every pass, including passes that failed.
            tbxAmpErrorCount.Text = ErrorCount.ToString();
            return true;
        }

        /// <summary>
        /// Shows one of three layouts. Type 0 hides everything except the labels. Type 1 shows the
        /// standard panel and button. Type 2 shows the GSI panel and button. A null entry ends the
        /// loop over its array, so the controls after it keep their current visibility.
        /// </summary>
        private void AutoReadSetControls(int type)
        {
            Control[] amp_std = { pbxAmpDisplay, btnAmpPanel1, btnAmpPanel2, btnAmpPanel3, btnAmpPanel4,
                                  pbxAmpInterlock, pbxAmpLocalLockout, pbxAmpFault, lblAmpInterlock, Label33, Label34,
                                  cbxAmpInterlock, cbxAmpLocked, tbxAmpSerPoll, lblAmpSerPoll };
            Control[] amp_gsi = { pbxAmpGsiPanel };
            Control[] amp_dis = { pbxAmpButton };
            Point p;

            foreach (var c in amp_std) {
                if (c is null)
                    break;
                if (type == 1)
                    c.Visible = true;
                else
                    c.Visible = false;
            }

            foreach (var c in amp_gsi) {
                if (c is null)
                    break;
                if (type == 2)
                    c.Visible = true;
                else
                    c.Visible = false;
            }

            // The button is hidden only for type 0 and is visible for both amp layouts.
            foreach (var c in amp_dis) {
                if (c is null)
                    break;
                if (type == 0)
                    c.Visible = false;
                else
                    c.Visible = true;
            }

            // Type 0 shares the standard labels and button position. Type 2 moves the button 45 px
            // lower, below the taller GSI panel.
            if (type < 2) {
                lblAmpPower.Text = "Power";
                lblAmpReflected.Text = "Reflected";
                p = pbxAmpButton.Location;
                p.Y = ButtonHeight_Default;
                pbxAmpButton.Location = p;
            } else if (type == 2) {
                lblAmpPower.Text = "F Total";
                lblAmpReflected.Text = "F Latched";
                p = pbxAmpButton.Location;
                p.Y = ButtonHeight_Default + 45;
                pbxAmpButton.Location = p;
            }

        } // AutoReadSetControls()

        /// <summary>
        /// Reads the display bitmap and LED states of a standard amp. If the display read fails, it
        /// draws a checkerboard and returns false before touching the LEDs.
        /// </summary>
        private bool AutoReadAmpStandard()
        {
            AutoReadSetControls(1);

            byte[] display;
            bool read_success;
            try {
                display = amp.Display; // get pixels to draw front panel
                read_success = true;
            } catch (Exception e) {
                Console.WriteLine("Exception: Display " + e.Message);
                // checkboard pattern as error indicator
                byte[] chk_pixels = new byte[512];
                // Steps 0, 2, …, 510. Alternating 85 and 170 sets opposite bit patterns in
                // neighbouring columns, which draws a checkerboard.
                for (int byte_idx = 0; byte_idx <= chk_pixels.Length - 2; byte_idx += 2) {
                    chk_pixels[byte_idx] = 85;
                    chk_pixels[byte_idx + 1] = 170;
                }
                display = chk_pixels;
                read_success = false;
            }

            FrontPanelDisplay_Update(display);
            pbxAmpDisplay.Invalidate();

            // button lit was used by others to indicate operate mode
            // but is not correct for the amps we support, and remote name is
            // confusing since the button does the same in local mode also
            // not a great concept. Use LEDs.
            if (!read_success) return false;

            // Each LED is compared with the cached this.leds, and only the controls whose state
            // changed are invalidated.
            Amplifier.Leds leds = amp.RemoteLeds; // get latest led status

            // The Standby LED drives the button light, not an operate LED.
            if (leds.Standby != button_lit) {
                button_lit = leds.Standby;
                pbxAmpButton.Invalidate();
            }

            if (leds.Interlock != this.leds.Interlock) {
                this.leds.Interlock = leds.Interlock;
                pbxAmpInterlock.Invalidate();
            }

            if (leds.Fault != this.leds.Fault) {
                this.leds.Fault = leds.Fault;
                pbxAmpFault.Invalidate();
            }

            if (leds.Local != this.leds.Local) {
                this.leds.Local = leds.Local;
                pbxAmpLocalLockout.Invalidate();
            }

            return true;
        }

        /// <summary>
        /// Reads the GSI LED word DISP_LEDS?: three comma-separated integers whose bits are spread
        /// over the three column arrays. Arrays change only on a successful parse. The panel is
        /// repainted only when some flag changed.
        /// </summary>
        private bool AutoReadAmpGsi()
        {
            AutoReadSetControls(2);

            pbxAmpGsiPanel.Width = 350;
            pbxAmpGsiPanel.Height = 150;

            var repaint = false;
            bool led;

            string resp = amp.Query("DISP_LEDS?");
            // Any reply starting with "Error" returns false before any LED state changes.
            if (resp.StartsWith("Error")) return false;

            string[] ledarr = resp.Split(',');

            try {
                // Non-numeric text throws InvalidCastException, which is caught below. Fewer than
                // three fields throw IndexOutOfRangeException, which goes up to AutoReadPanel's
                // catch.
                var col1 = Conversions.ToInteger(ledarr[0]);
                var col2 = Conversions.ToInteger(ledarr[1]);
                var col3 = Conversions.ToInteger(ledarr[2]);

                for (int idx = 0; idx <= 7; idx++) {
                    // Bit idx of the first number maps to module idx+1. For example, 5 (binary
                    // 101) lights Module 1 and Module 3.
                    led = (col1 >> idx & 1) != 0;
                    if (AutoReadAmpGsiLedsCol1[idx] != led) repaint = true;
                    AutoReadAmpGsiLedsCol1[idx] = led;
                }

                for (int idx = 0; idx <= 7; idx++) {
                    led = (col2 >> idx & 1) != 0;
                    // Bit 7 of the second number is the Driver LED, which is index 8 of the first
                    // column.
                    if (idx == 7) {
                        if (AutoReadAmpGsiLedsCol1[8] != led) repaint = true;
                        AutoReadAmpGsiLedsCol1[8] = led;
                        continue;
                    }
                    if (idx >= 0 && idx <= 6) {
                        // Bits 0 to 6 are stored in reverse order. Bit 0 goes to index 6 (PSU
                        // Power Fail) and bit 6 goes to index 0 (PSU 1).
                        if (AutoReadAmpGsiLedsCol2[6 - idx] != led) repaint = true;
                        AutoReadAmpGsiLedsCol2[6 - idx] = led;
                    }
                }

                for (int idx = 0; idx <= 7; idx++) {
                    led = (col3 >> idx & 1) != 0;
                    switch (idx) {
                        case 0:
                            // Bit 0 of the third number is Standby. Bits 1 to 4 go to indices 5
                            // down to 2, so bit 4 is PSU Enable.
                            if (AutoReadAmpGsiLedsCol3[1] != led) repaint = true;
                            AutoReadAmpGsiLedsCol3[1] = led;
                            break;
                        case 1:
                        case 2:
                        case 3:
                        case 4:
                            if (AutoReadAmpGsiLedsCol3[6 - idx] != led) repaint = true;
                            AutoReadAmpGsiLedsCol3[6 - idx] = led;
                            break;
                        case 5:
                        case 6:
                            // Bits 5 and 6 land in the second column at indices 8 and 7 (System
                            // Temp High and PSU Over Temp).
                            if (AutoReadAmpGsiLedsCol2[13 - idx] != led)
                                repaint = true;
                            AutoReadAmpGsiLedsCol2[13 - idx] = led;
                            break;
                        case 7:
                            // Bit 7 is inverted: a clear bit lights the button. Only a change
                            // invalidates it.
                            if (button_lit != !led) {
                                button_lit = !led;
                                pbxAmpButton.Invalidate();
                            }
                            break;
                    }
                }

                // The Power indicator shows whether all three numbers parsed.
                AutoReadAmpGsiLedsCol3[0] = true;
            } catch (InvalidCastException ex) {
                FormDebug("AutoReadGsi", ex);
                AutoReadAmpGsiLedsCol3[0] = false;
            }

            if (repaint) {
                pbxAmpGsiPanel.Invalidate();
            }

            return true;
        }

        /// <summary>
        /// Paint handler for the GSI panel. It draws one LED and one label per array entry in three
        /// columns at x 0, 125 and 250, with the label picked by index. The first two columns use
        /// red when lit; the third uses green when lit and dark otherwise.
        /// </summary>
        private void AutoReadAmpGsiUpdate(object sender, PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            string text;
            using Font font = new Font("Arial", 8, FontStyle.Regular);
            var col = 0;
            var row = 0;
            var idx = 0;

            foreach (var lit in AutoReadAmpGsiLedsCol1) {
                switch (idx) {
                    case 8:
                        {
                            text = "Driver";
                            break;
                        }

                    default:
                        {
                            text = "Module " + (idx + 1).ToString();
                            break;
                        }
                }

                if (lit) {
                    DrawLed(g, 3, col, row);
                } else {
                    DrawLed(g, -1, col, row);
                }

                DrawText(g, text, font, col + 20, row + 1, 50, 15);
                // Rows are 17 px apart in the first two columns and 27 px apart in the third.
                row += 17;
                idx += 1;
            }

            col = 125;
            row = 0;
            idx = 0;

            // Index 8 and any higher index fall to the default label "System Temp High".
            foreach (var lit in AutoReadAmpGsiLedsCol2) {
                switch (idx) {
                    case 0:
                    case 1:
                    case 2:
                    case 3:
                        {
                            text = "PSU " + (idx + 1).ToString();
                            break;
                        }

                    case 4:
                        {
                            text = "Module Over Temp";
                            break;
                        }

                    case 5:
                        {
                            text = "Trans Curr Unreg";
                            break;
                        }

                    case 6:
                        {
                            text = "PSU Power Fail";
                            break;
                        }

                    case 7:
                        {
                            text = "PSU Over Temp";
                            break;
                        }

                    default:
                        {
                            text = "System Temp High";
                            break;
                        }
                }

                if (lit) DrawLed(g, 3, col, row); else DrawLed(g, -1, col, row);
                DrawText(g, text, font, col + 20, row + 1, 50, 15);
                row += 17;
                idx += 1;
            }

            col = 250;
            row = 0;
            idx = 0;

            foreach (var lit in AutoReadAmpGsiLedsCol3) {
                switch (idx) {
                    case 0:
                        {
                            text = "Power";
                            break;
                        }

                    case 1:
                        {
                            text = "Standby";
                            break;
                        }

                    case 2:
                        {
                            text = "PSU Enable";
                            break;
                        }

                    case 3:
                        {
                            text = "RF Enable";
                            break;
                        }

                    case 4:
                        {
                            text = "RS-422 RX";
                            break;
                        }

                    default:
                        {
                            text = "RS-422 TX";
                            break;
                        }
                }

                if (lit) DrawLed(g, 0, col, row); else DrawLed(g, 4, col, row);
                DrawText(g, text, font, col + 20, row + 1, 50, 15);
                row += 27;
                idx += 1;
            }
        }

        /// <summary>
        /// Runs one panel-mode pass. It checks the connection, picks a reader by amp type, then
        /// refreshes the manufacturer and model text on the panel. Returns false on disconnect, on
        /// an unknown type, on a failed reader, or the first time identification fails after names
        /// were shown.
        /// </summary>
        private bool AutoReadPanel()
        {
            string errmsg = "";
            bool read_success = false;
            amp.Check(ref errmsg);
            // Matches only the exact lowercase "Error: not connected". Other error texts go on to
            // the type check.
            if (errmsg == "Error: not connected") {
                amp.Close();
                lbxAmpDevice.BackColor = SystemColors.Control;
                AmpMode = AmpModeEnum.MODE_MANUAL;
                AmpConnectui(false);
                return false;
            }

            // detect amp type and update display
            string AmpType = amp.Type;
            try {
                if (AmpType.StartsWith("Error")) {
                    AutoReadSetControls(0);
                    read_success = false;
                } else if (AmpType.Split(',')[1].Contains("GSI")) {
                    read_success = AutoReadAmpGsi();
                } else {
                    read_success = AutoReadAmpStandard();
                }
            } catch (IndexOutOfRangeException) {
                AutoReadSetControls(0);
                read_success = false;
            }

            if (!read_success) return false;

            // The identification is expected to have exactly four comma fields, of which the first
            // two are used.
            string manuf = amp.Identification;
            if (!manuf.StartsWith("Error")) {
                string[] manufarr = manuf.Split(',');

                // check there are 4 elements
                if (manufarr.Length == 4) {
                    // The tab is repainted only when the names change, not on every pass.
                    if (panelmanuf != manufarr[0] || panelmodel != manufarr[1]) {
                        panelmanuf = manufarr[0];
                        panelmodel = manufarr[1];
                        tabAmpPanel.Invalidate();
                    }
                } else {
                    // Any other field count sets placeholder names without invalidating, so they
                    // appear at the next repaint.
                    panelmanuf = "Make";
                    panelmodel = "Model";
                }
            } else {
                // Names are cleared once, and that pass returns false. Later failing passes find
                // empty names, skip this block and return true.
                if (!String.IsNullOrEmpty(panelmanuf) || !String.IsNullOrEmpty(panelmodel)) {
                    panelmanuf = "";
                    panelmodel = "";
                    tabAmpPanel.Invalidate();
                    read_success = false;
                    return read_success;
                }
            }

            return read_success; // all is good
        }

        // auto read each amp's info

        private void AutoRead()
        {
            // Worker-thread loop that runs until ExitApp is set or a failed pass stops it. It
            // relies on Thread.Interrupt to wake from manual mode or to cut a pause short.
            var autoread_success = true;

            // Turns off the Windows Forms cross-thread check, because this thread reads
            // cbxAmpAutoErrorBehaviour.Checked directly.
            CheckForIllegalCrossThreadCalls = false;

            while (true) {
                switch (AmpMode) {
                    case AmpModeEnum.MODE_TEXT:
                        {
                            try {
                                // Invoke runs the pass on the UI thread and blocks this thread
                                // until it finishes. The boxed result is cast back to bool.
                                if (!ExitApp) autoread_success = (bool)Invoke(new Func<bool>(AutoReadText));
                            } catch (ThreadInterruptedException) {
                                // the wake-up call, or the close: stop waiting for the pass
                            }
                            break;
                        }

                    case AmpModeEnum.MODE_PANEL:
                        {
                            try {
                                if (!ExitApp) autoread_success = (bool)Invoke(new Func<bool>(AutoReadPanel));
                            } catch (ThreadInterruptedException) {
                                // the wake-up call, or the close: stop waiting for the pass
                            }
                            break;
                        }

                    default:
                        {
                            try {
                                // Manual mode sleeps until another thread interrupts it. The error
                                // count is then reset before the next mode is read.
                                if (!ExitApp) Thread.Sleep(Timeout.Infinite);
                            } catch (ThreadInterruptedException) {
                                // the wake-up call
                            }
                            ErrorCount = 0;
                            break;
                        }
                }

                if (ExitApp)
                    break;

                // A failed pass ends the loop only while error behaviour is checked. Otherwise
                // polling continues.
                if (cbxAmpAutoErrorBehaviour.Checked)
                    if (!autoread_success)
                        break;

                // throttle back the gpib queries
                try {
                    // UpdateRate is read fresh each loop, so a new value applies from the next
                    // pause onward.
                    Thread.Sleep(pr.Settings.Default.UpdateRate);
                } catch (ThreadInterruptedException w) {
                    FormDebug("AutoRead", w);
                }
            }
        } // AutoRead()

        private void AmpModeChanged(object sender, EventArgs e)
        {
            this.TabChanged(this, EventArgs.Empty);
        }

        private void AutoUpdateRateChanged(object sender, EventArgs e)
        {
            // Stores the spinner value in the setting that AutoRead and the serial-poll timing
            // read on each pass.
            pr.Settings.Default.UpdateRate = (int)nudAmpUpdateTime.Value;
        }

        private void tmrStatus_Tick(object sender, EventArgs e)
        {
            tbxAmpStatus.Text = (string)amp.Status();
        }

        /// <summary>
        /// Unlit pixels are drawn first, then the lit ones with anti-aliasing. Nothing is drawn
        /// until FrontPanelDisplay_Update has run once.
        /// </summary>
        private void FrontPanelDisplay_Paint(object sender, PaintEventArgs e)
        {
            if (litpixels == null) return;
            if (unlitpixels == null) return;

            e.Graphics.FillRectangles(unlitbrush, unlitpixels);
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            e.Graphics.FillRectangles(litbrush, litpixels);
        }

        /// <summary>
        /// Each byte is one column of eight pixels, least significant bit at the top. There are 128
        /// bytes per band, and each pixel is drawn as a 2×2 square. For example, byte 130 is in
        /// band 1 (y 16 to 30) at x 4. 512 bytes make 4096 pixels, a 256×64 image.
        /// </summary>
        private void FrontPanelDisplay_Update(byte[] pixels)
        {
            byte pixel_bits;
            var lit_idx = 0;
            var unlit_idx = 0;
            var y = 0;
            var x = 0;
            var row = 0;

            // The capacity of 4097 holds one full 512-byte display with one slot to spare.
            litpixels = new Rectangle[4097];
            unlitpixels = new Rectangle[4097];

            for (int i = 0; i < pixels.Length; i++) {
                pixel_bits = pixels[i];
                row = i >> 7;
                y = row * 16; // 8 pixels * (2 by 2 pixel size)
                x = i % 128 * 2;
                for (int j = 0; j <= 7; j++) {
                    if ((pixel_bits & 1) != 0) {
                        litpixels[lit_idx] = new Rectangle(x, y, 2, 2);
                        lit_idx++;
                    } else {
                        unlitpixels[unlit_idx] = new Rectangle(x, y, 2, 2);
                        unlit_idx++;
                    }

                    y = y + 2;
                    pixel_bits >>= 1;
                }
            }

            // Trims each array to its count plus one, so each keeps one trailing empty rectangle
            // at the origin.
            Array.Resize(ref litpixels, lit_idx + 1);
            Array.Resize(ref unlitpixels, unlit_idx + 1);
        }

        /// <summary>
        /// Builds three concentric ellipse bounds inset 2, 6 and 14 px. For a 60×60 box these are
        /// 56, 48 and 32 px wide. Painting outer, middle, inner leaves a coloured ring between the
        /// middle and inner bounds. The gray gradient tiles every 4 px at 45 degrees.
        /// </summary>
        private void FrontPanelButton_Init()
        {
            int bwidth = pbxAmpButton.Width;
            int bheight = pbxAmpButton.Height;

            int offset = 2;
            button_bound_out = new Rectangle(offset, offset, bwidth - offset * 2, bheight - offset * 2);

            offset = 6;
            button_bound_mid = new Rectangle(offset, offset, bwidth - offset * 2, bheight - offset * 2);

            offset = 14;
            button_bound_in = new Rectangle(offset, offset, bwidth - offset * 2, bheight - offset * 2);

            button_litbrush = new SolidBrush(Color.Aqua);
            button_unlitbrush = new SolidBrush(Color.Black);

            int lighter = 195, darker = 111;
            button_metal = new LinearGradientBrush(new Rectangle(0, 0, 4, 4),
                                                   Color.FromArgb(darker, darker, darker),
                                                   Color.FromArgb(lighter, lighter, lighter), 45);
        }

        private void FrontPanelButton_Paint(object sender, PaintEventArgs e)
        {
            Graphics g = e.Graphics;

            g.SmoothingMode = SmoothingMode.AntiAlias;

            // Only the middle fill differs: aqua when lit, black when not.
            if (button_lit) {
                g.FillEllipse(button_metal, button_bound_out);
                g.FillEllipse(button_litbrush, button_bound_mid);
                g.FillEllipse(button_metal, button_bound_in);
            } else {
                g.FillEllipse(button_metal, button_bound_out);
                g.FillEllipse(button_unlitbrush, button_bound_mid);
                g.FillEllipse(button_metal, button_bound_in);
            }
        }

        private void FrontPanelButton_Click(object sender, EventArgs e)
        {
            // Sends standby only. The button light changes when the next poll reads the LEDs.
            amp.Standby();
        }

        private void FrontPanel_Init()
        {
        }

        /// <summary>
        /// Draws the manufacturer at bottom left and the model right-aligned at bottom right, using
        /// the measured width within 300 px. A bordered outline is added only for one exact
        /// manufacturer string.
        /// </summary>
        private void FrontPanel_Paint(object sender, PaintEventArgs e)
        {
            int w = tabAmpPanel.Width;
            int h = tabAmpPanel.Height;
            int edgecut = 35;
            int trim = 20;
            Graphics g = e.Graphics;

            g.SmoothingMode = SmoothingMode.AntiAlias;
            using var MyFont = new Font("Arial", 20, FontStyle.Italic);

            g.DrawString(panelmanuf, MyFont, panelink.Brush, trim + edgecut, h - trim - edgecut);

            int panelmodelw = (int)g.MeasureString(panelmodel, MyFont, 300).Width;
            g.DrawString(panelmodel, MyFont, panelink.Brush, w - panelmodelw - edgecut, h - trim - edgecut);

            if (panelmanuf == "SYDELIN") {
                g.DrawLine(panelink, trim + edgecut, trim, w - trim - edgecut, trim);
                g.DrawLine(panelink, w - trim, trim + edgecut, w - trim, h - trim - edgecut);
                g.DrawLine(panelink, w - trim - edgecut, h - trim, trim + edgecut, h - trim);
                g.DrawLine(panelink, trim, h - trim - edgecut, trim, trim + edgecut);

                // With edgecut doubled to 70, each 100-degree arc in a 70 px square joins two of
                // the straight edges at one corner.
                edgecut *= 2;
                g.DrawArc(panelink, trim, trim, edgecut, edgecut, 175, 100);
                g.DrawArc(panelink, w - trim - edgecut, trim, edgecut, edgecut, 265, 100);
                g.DrawArc(panelink, w - trim - edgecut, h - trim - edgecut, edgecut, edgecut, 355, 100);
                g.DrawArc(panelink, trim, h - trim - edgecut, edgecut, edgecut, 85, 100);
            }
        }

        /// <summary>
        /// Both LED bounds are sized from pbxAmpInterlock and reused by every LED picture and by
        /// DrawLed. The 1 px inset is the body and the 4 px inset is the inner highlight.
        /// </summary>
        private void FrontPanelLeds_Init()
        {
            int offset = 1;
            led_bound = new Rectangle(offset, offset, pbxAmpInterlock.Width - offset * 2, pbxAmpInterlock.Height - offset * 2);

            offset = 4;
            led_bound1 = new Rectangle(offset, offset, pbxAmpInterlock.Width - offset * 2, pbxAmpInterlock.Height - offset * 2);
        }

        /// <summary>
        /// When lit, the body and the highlight are filled. When unlit, only the body is filled.
        /// The fault and lockout handlers below do the same.
        /// </summary>
        private void FrontPanelInterlock_Paint(object sender, PaintEventArgs e)
        {
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            if (leds.Interlock) {
                e.Graphics.FillEllipse(led_lit1, led_bound);
                e.Graphics.FillEllipse(led_lit2, led_bound1);
            } else {
                e.Graphics.FillEllipse(led_unlit, led_bound);
            }
        }

        private void FrontPanelFault_Paint(object sender, PaintEventArgs e)
        {
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            if (leds.Fault) {
                e.Graphics.FillEllipse(led_lit1, led_bound);
                e.Graphics.FillEllipse(led_lit2, led_bound1);
            } else {
                e.Graphics.FillEllipse(led_unlit, led_bound);
            }
        }

        private void FrontPanelLocalLockout_Paint(object sender, PaintEventArgs e)
        {
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            if (leds.Local) {
                e.Graphics.FillEllipse(led_lit1, led_bound);
                e.Graphics.FillEllipse(led_lit2, led_bound1);
            } else {
                e.Graphics.FillEllipse(led_unlit, led_bound);
            }
        }

        /// <summary>
        /// Unpacks 26 LED flags from the reply into led_array: groups of 9, 9, 4 and 4 characters,
        /// skipping two characters after each group. The groups start at characters 0, 11, 22 and
        /// 28, so a full reply needs at least 32 characters. Only '1' counts as on.
        /// </summary>
        private static void AutoLeds_Update(string resp, bool[] led_array)
        {
            try {
                // 4 col * 8 row * 1 bit packed in a 20 char string
                char[] lights = resp.ToCharArray();
                int c_num = 0;
                int led_num = 0;
                for (int idx = 0; idx <= 3; idx++) {
                    for (int jdx = 0; jdx <= 8; jdx++) {
                        if (idx > 1 && jdx > 3)
                            break;
                        // An array shorter than 26 entries is filled by AutoLeds_Blank instead of
                        // being partly filled.
                        if (led_num >= led_array.Length) {
                            AutoLeds_Blank(led_array);
                            return;
                        }

                        if (lights[c_num] == '1')
                            led_array[led_num] = true;
                        else
                            led_array[led_num] = false;
                        c_num++;
                        led_num++;
                    }

                    c_num += 2;
                }
            } catch (System.IndexOutOfRangeException) {
                // A reply too short for the 32 characters the loop reads is handled the same way.
                AutoLeds_Blank(led_array);
            }

        }

        /// <summary>
        /// Sets every flag true, so a bad reply shows every LED as on.
        /// </summary>
        private static void AutoLeds_Blank(bool[] led_array)
        {
            for (int k = 0; k < led_array.Length; k++)
                led_array[k] = true;
        }

        /// <summary>
        /// Rotates by the given degrees about (x, y) on a fresh matrix. This replaces the current
        /// transform rather than adding to it, and the saved state is restored afterwards.
        /// DrawStatusGsi uses 270 for vertical labels.
        /// </summary>
        private void DrawText(Graphics g, string text, Font font, int x, int y, int width, int height, int rotation = 0)
        {
            GraphicsState savestate = g.Save();

            using var matrix = new Matrix();
            matrix.RotateAt(rotation, new PointF(x, y), MatrixOrder.Append);
            g.Transform = matrix;

            g.DrawString(text, font, paneltxtcol, x, y, paneltxtfmt);
            g.Restore(savestate);
        }

        /// <summary>
        /// Colour codes: 0 green, 1 yellow, 2 orange, 3 red, 4 dark, and any other value unlit. The
        /// LED bounds are shifted by (x, y), so every LED is the size of the interlock LED.
        /// </summary>
        private void DrawLed(Graphics g, int colour, int x, int y)
        {
            Rectangle rel = led_bound;
            Rectangle rel1 = led_bound1;
            rel.Offset(x, y);
            rel1.Offset(x, y);
            switch (colour) {
                case 0:
                    {
                        g.FillEllipse(led_gn_lit1, rel);
                        g.FillEllipse(led_gn_lit2, rel1);
                        break;
                    }

                case 1:
                    {
                        g.FillEllipse(led_yw_lit1, rel);
                        g.FillEllipse(led_yw_lit2, rel1);
                        break;
                    }

                case 2:
                    {
                        g.FillEllipse(led_or_lit1, rel);
                        g.FillEllipse(led_or_lit2, rel1);
                        break;
                    }

                case 3:
                    {
                        g.FillEllipse(led_rd_lit1, rel);
                        g.FillEllipse(led_rd_lit2, rel1);
                        break;
                    }

                case 4:
                    {
                        g.FillEllipse(led_dark1, rel);
                        g.FillEllipse(led_dark2, rel1);
                        break;
                    }

                default:
                    {
                        g.FillEllipse(led_unlit1, rel);
                        g.FillEllipse(led_unlit2, rel1);
                        break;
                    }
            }
        }

        /// <summary>
        /// Draws the GSI status strips. There are nine module strips (DRV, M1 to M8) at x 30 to
        /// 190, and four PSU strips at x 245 to 305, each 20 px wide. Each strip has two LEDs. The
        /// level is twice the current flag plus the latched flag: 0 green, 1 yellow, 2 orange, 3
        /// red.
        /// </summary>
        private void DrawStatusGsi(PaintEventArgs e)
        {
            string text;
            int x;
            int col, led;
            int row, offset;
            int y = 5;
            int height = pbxAmpStatusPicture.Height - 6;
            Graphics g = e.Graphics;
            using Font labelFont = new Font("Arial", 10, FontStyle.Italic);
            using Font font = new Font("Arial", 6, FontStyle.Regular);

            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            DrawText(g, "Current", font, 0, 48, 20, 50);
            DrawText(g, "Fault", font, 8, 68, 20, 50);
            DrawText(g, "Temp", font, 220, 48, 20, 50);
            DrawText(g, "AC_OK", font, 214, 68, 20, 50);

            for (col = 0; col <= 1; col++) {
                for (row = 0; row <= 8; row++) {
                    if (col == 0) {
                        offset = 9;
                        x = (row + 1) * 20 + 10;
                        if (row == 0) {
                            text = "DRV";
                        } else {
                            text = "M" + row.ToString();
                        }

                        // Module strips use LEDs 0 to 8 on top and 9 to 17 below, which are the
                        // first two groups of AutoLeds_Update.
                        led = row;
                    } else if (row > 3) {
                        break;
                    } else {
                        offset = 4;
                        x = (row + 1) * 20 + 225;
                        text = "PS" + (row + 1).ToString();
                        // PSU strips use LEDs 18 to 21 on top and 22 to 25 below, which are the
                        // two 4-character groups.
                        led = row + 18;
                    }

                    g.DrawRectangle(paneltxtpen, x, y, 20, height);
                    DrawText(g, text, labelFont, x + 3, 40, 20, 40, 270);

                    int led_lvl = 0;
                    if (led_current[led]) led_lvl += 2;
                    if (led_latches[led]) led_lvl += 1;
                    DrawLed(g, led_lvl, x + 3, y + 40);

                    led_lvl = 0;
                    if (led_current[led + offset]) led_lvl += 2;
                    if (led_latches[led + offset]) led_lvl += 1;
                    DrawLed(g, led_lvl, x + 3, y + 60);
                }
            }
        }

        /// <summary>
        /// Draws only for GSI amps. For other amps the picture stays blank.
        /// </summary>
        private void AutoLeds_Paint(object sender, PaintEventArgs e)
        {
            if (amp_type_gsi) DrawStatusGsi(e);
        }

        /// <summary>
        /// Has an empty body, so the exceptions passed in are discarded.
        /// </summary>
        private void FormDebug(string exc_class, Exception exc)
        {
        }

        private void ListTypes(object sender, EventArgs e)
        {
            // Lists the amp's properties in the text box, separated by commas.
            tbxAmpList.Text = String.Join(", ", amp.Properties().ToArray());
        }

        private void UpdateAdaptors(object sender, EventArgs e)
        {
            // Forwards the event to the parameterless overload.
            UpdateAdaptors();
        }

        private void AmpChangeDevice(object sender, EventArgs e) => AmpChangeDevice();
    }
}
