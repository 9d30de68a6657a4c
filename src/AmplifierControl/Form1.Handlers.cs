/*
 * Event handlers and helpers of the main form that tie the window's controls to the Amplifier
 * object held in `amp`. Loading restores the saved window position and disposes the internal,
 * debug and calibrate tabs and the update buttons. It then creates `amp`, fills the device list,
 * starts the status timer and the background `AutoRead` thread, and applies the current mode.
 * Picking a device reopens `amp` and enables controls according to the open result, while tab
 * changes set `AmpMode` and wake or start the background thread. Firmware update work goes through
 * an updater in `upd` whose callbacks switch the update buttons, and closing stops the thread,
 * closes `amp` and saves settings.
 */
using System;
using System.Windows.Forms;
using AmplifierControl;
using Sydelin;
using System.Drawing.Text;
using System.Drawing;
using System.Threading;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace AmplifierControl
{
	public partial class Form1 : Form
	{
		/// <summary>
		/// Order matters here: `amp` must exist before `UpdateAdaptors` (which calls
		/// `amp.Enumerate`) and before the background thread starts. The default size is captured
		/// only after the front panel init calls, and `TabResize` ignores calls until it is set.
		/// </summary>
		private void FormLoad(System.Object sender, System.EventArgs e)
		{
			Thread.CurrentThread.Name = "Main_Thread";
			this.Icon = global::AmplifierControl.My.Resources.Resources.favicon;

			// Restore the window location
			StartPosition = FormStartPosition.Manual;
			// A negative saved coordinate centres the form on that axis of the primary screen. For
			// example, with a working area 1920 wide and a form 600 wide, X becomes (1920 - 600) /
			// 2 = 660.
			Point DefaultLocation = new Point(AmplifierControl.Properties.Settings.Default.WindowX, AmplifierControl.Properties.Settings.Default.WindowY);
			if (DefaultLocation.X < 0)
			{
				DefaultLocation.X = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - this.Width) / 2;
			}

			if (DefaultLocation.Y < 0)
			{
				DefaultLocation.Y = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - this.Height) / 2;
			}

			// The working area of the screen holding the point is used to pull the right and
			// bottom edges back inside it. For example, with an area at X 0, width 1920, a form
			// 600 wide and a saved X of 1500, 2100 > 1920 gives X = 1320. Left and top edges are
			// not adjusted.
			Rectangle ScreenArea = Screen.GetWorkingArea(DefaultLocation);
			if (DefaultLocation.X + this.Width > ScreenArea.Width + ScreenArea.X)
			{
				DefaultLocation.X = ScreenArea.Width + ScreenArea.X - this.Width;
			}

			if (DefaultLocation.Y + this.Height > ScreenArea.Height + ScreenArea.Y)
			{
				DefaultLocation.Y = ScreenArea.Height + ScreenArea.Y - this.Height;
			}

			Location = DefaultLocation;

			//GPIB
			cbxAmpAutoErrorBehaviour.Checked = AmplifierControl.Properties.Settings.Default.StopOnErrors;

			// Both controls are reparented directly onto the form.
			gbxAmpInterface.Parent = this;
			tcAmpMode.Parent = this;

			// Disposing removes these tabs and controls from the form entirely rather than just
			// hiding them, unlike the two text boxes below.
			tabAmpInternal.Dispose();
			tabAmpDebug.Dispose();
			tabAmpCalibrate.Dispose();
			tbxAmpCustomAuto.Visible = false;
			tbxAmpCustomAutoQuery.Visible = false;
			btnAmpUpdateStart.Dispose();
			btnAmpUpdateQuery.Dispose();
			btnAmpUpdateOpenHexfile.Dispose();
			btnAmpUpdateErase.Dispose();
			btnAmpUpdateProgram.Dispose();
			btnAmpUpdateVerify.Dispose();
			btnAmpUpdateReset.Dispose();
			btnAmpUpdateStop.Dispose();
			pbxAmpStatusPicture.Dispose();

			// Type 0 shows the standard measurement buttons and hides the GSI ones until `AmpType`
			// detects a GSI device.
			this.ShowButtons(0);

			amp = new Amplifier();
			nudAmpUpdateTime.Value = AmplifierControl.Properties.Settings.Default.UpdateRate;
			UpdateAdaptors();
			// Status timer ticks every 250 ms.
			tmrStatus.Interval = 250;
			tmrStatus.Start();
			// No thread exists yet at load, so this starts a new `AutoRead` thread rather than
			// interrupting one.
			AutoThreadActivate();
			this.FrontPanel_Init();
			this.FrontPanelButton_Init();
			this.FrontPanelLeds_Init();
			btnAmpIFC.Visible = false;
			btnAmpSDC.Visible = false;
			tbxAmpStatus.Visible = false;
			pbxAmpGsiPanel.Visible = false;
			// These become the baseline for `TabResize`; the panel tab widens the window relative
			// to them.
			WindowWidth_Default = this.Width;
			WindowHeight_Default = this.Height;
			ButtonHeight_Default = pbxAmpButton.Location.Y;

			// Applies the current mode once at startup, with empty event arguments.
			AmpModeChanged(this, System.EventArgs.Empty);

			//The about tab
			lblAboutVersion.Text = "V " + Application.ProductVersion;
			lblAboutCompany.Text = Application.CompanyName;
			lblAboutProduct.Text = Application.ProductName;
			// The date shown is the last write time of the running assembly file, formatted as
			// year-month-day.
			lblAboutDate.Text = String.Format("{0:yyyy-MM-dd}",System.IO.File.GetLastWriteTime(Assembly.GetExecutingAssembly().Location));

		}

		/// <summary>
		/// `ExitApp` is set before the interrupt so the woken `AutoRead` thread can see it. `Join`
		/// waits for that thread to end before `amp` is closed. If any step throws, the message is
		/// shown and the rest of the try block is skipped, including storing the location, but
		/// `Save` still runs.
		/// </summary>
		private void FormClose(object sender, FormClosedEventArgs e)
		{
			try
			{
				ExitApp = true;
				AutoThread.Interrupt();
				AutoThread.Join();
				amp.Close();
				if (upd != null)
					upd.Dispose();
				AmplifierControl.Properties.Settings.Default.WindowX = this.Location.X;
				AmplifierControl.Properties.Settings.Default.WindowY = this.Location.Y;
				//GPIB
				AmplifierControl.Properties.Settings.Default.StopOnErrors = cbxAmpAutoErrorBehaviour.Checked;
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
			AmplifierControl.Properties.Settings.Default.Save();
		}

		/// <summary>
		/// Releases the brush, LED, button and panel drawing objects held in fields.
		/// </summary>
		private void FormDispose()
		{
			litbrush.Dispose();
			unlitbrush.Dispose();
			led_lit1.Dispose();
			led_lit2.Dispose();
			led_unlit.Dispose();
			button_litbrush.Dispose();
			button_unlitbrush.Dispose();
			button_metal.Dispose();
			led_gn_lit1.Dispose();
			led_gn_lit2.Dispose();
			led_yw_lit1.Dispose();
			led_yw_lit2.Dispose();
			led_or_lit1.Dispose();
			led_or_lit2.Dispose();
			led_rd_lit1.Dispose();
			led_rd_lit2.Dispose();
			led_unlit1.Dispose();
			led_unlit2.Dispose();
			led_dark2.Dispose();
			led_dark1.Dispose();

			panelink.Dispose();
			paneltxtfmt.Dispose();
			// Any exception from this one disposal is swallowed so that `paneltxtpen` is still
			// disposed afterwards.
			try
			{
				paneltxtcol.Dispose();
			}
			catch (Exception)
			{
				//Do nothing
			}
			paneltxtpen.Dispose();
		}

		/// <summary>
		/// If the thread is alive, `Interrupt` raises `ThreadInterruptedException` in it at its
		/// current or next blocking wait, letting it react to a changed `AmpMode`. Otherwise a
		/// fresh thread running `AutoRead` is created and started.
		/// </summary>
		private void AutoThreadActivate()
		{
			if (AutoThread != null && AutoThread.IsAlive) {
				AutoThread.Interrupt();
			} else {
				AutoThread = new Thread(new ThreadStart(AutoRead));
				AutoThread.Name = "Auto_Thread";
				AutoThread.Start();
			}
		}

		/// <summary>
		/// Width grows by `deltawidth` and height shrinks by `deltaheight` from the stored
		/// defaults. For example, a default of 500x400 with (110, 0) gives 610x400.
		/// </summary>
		private void TabResize(int deltawidth, int deltaheight)
		{
			//Do nothing if neither stored width or height are set nonzero yet
			if(WindowWidth_Default == 0 || WindowHeight_Default == 0)
			{
				// Main activity has not yet set the default window size
				return;
			}

			//Possibility to add expandable areas to the window, where the default is the usual small window
			this.Width = WindowWidth_Default + deltawidth;
			this.Height = WindowHeight_Default - deltaheight;
			// Stretches the device list to its parent's width, leaving a 10 pixel margin on the
			// right.
			lbxAmpDevice.Width = lbxAmpDevice.Parent.Width - lbxAmpDevice.Left - 10;
		}

		/// <summary>
		/// The auto and panel tabs switch to text or panel mode and wake the background thread.
		/// Every other tab forces manual mode. The error count restarts at zero on every tab
		/// change.
		/// </summary>
		private void TabChanged(object sender, System.EventArgs e)
		{
			switch (tcAmpMode.SelectedTab.Name) {
				case "tabAmpAuto":
					TabResize(0, 0);
					AmpMode = AmpModeEnum.MODE_TEXT;
					AutoThreadActivate();
					break;
				case "tabAmpPanel":
					TabResize(110, 0);
					AmpMode = AmpModeEnum.MODE_PANEL;
					AutoThreadActivate();
					break;
				case "tabAmpCalibrate":
					TabResize(0, 0);
					CalibrateTabSelected();
					AmpMode = AmpModeEnum.MODE_MANUAL;
					break;
				default:
					TabResize(0, 0);
					AmpMode = AmpModeEnum.MODE_MANUAL;
					break;
			}

			ErrorCount = 0;
		}

		/// <summary>
		/// Closes the current connection and opens the selected entry. `S_ERROR` leaves the list
		/// grey and shows "[not connected]". Any other result stores the board id in settings,
		/// ignoring settings errors, and turns the list green. Only `S_FULL` enables the device
		/// controls; other successes keep them disabled and force manual mode.
		/// </summary>
		private void AmpChangeDevice()
		{
			// The connected look and the controls are cleared before closing, so a failed open
			// does not leave the previous device looking connected.
			lbxAmpDevice.BackColor = System.Drawing.SystemColors.Control;
			AmpConnectui(false);
			amp.Close();
			ReturnCodes result = amp.Open(lbxAmpDevice.SelectedItem as string);
			if (result != ReturnCodes.S_ERROR) {
				try {
					AmplifierControl.Properties.Settings.Default.AmpBoardId = lbxAmpDevice.SelectedItem as string;
				} catch {
				}
				lbxAmpDevice.BackColor = System.Drawing.Color.LightGreen;
				if (result == ReturnCodes.S_FULL) {
					AmpConnectui(true);
					AmpModeChanged(this, System.EventArgs.Empty);
				} else {
					AmpConnectui(false);
					// "The drivers are open but the EVB is not responding"
					AmpMode = AmpModeEnum.MODE_MANUAL;
					AmpModeChanged(this, System.EventArgs.Empty);
				}
			} else {
				lbxAmpDevice.BackColor = System.Drawing.SystemColors.Control;
				tbxAmpResponse.Text = "[not connected]";
				AmpConnectui(false);
			}
			// The IFC/SDC buttons and status box appear only when the selected entry's text
			// contains "GPIB".
			if (lbxAmpDevice.SelectedItem != null && lbxAmpDevice.SelectedItem.ToString().Contains("GPIB")) {
				btnAmpIFC.Visible = true;
				btnAmpSDC.Visible = true;
				tbxAmpStatus.Visible = true;
			} else {
				btnAmpIFC.Visible = false;
				btnAmpSDC.Visible = false;
				tbxAmpStatus.Visible = false;
			}
			ErrorCount = 0;
		}

		private void AmpConnectui(bool state)
		{
			// Every control in this array is enabled or disabled together. A control that needs a
			// connected device must be listed here to follow the connection state.
			System.Windows.Forms.Control[] ConnectButtonsArray = {
				btnAmpIdentify,
				btnAmpMute,
				btnAmpUnmute,
				btnAmpPower,
				btnAmpReflected,
				btnAmpRuntime,
				btnAmpTemp,
				btnAmpSupplyA,
				btnAmpSupplyB,
				btnAmpSupplyC,
				btnAmpSDC,
				btnAmpStandby,
				btnAmpOper,
				btnAmpStandby2,
				btnAmpLock,
				btnAmpUnlock,
				btnAmpLockedGet,
				btnAmpUptime,
				btnAmpClearTime,
				btnAmpFault,
				btnAmpInterlock,
				btnAmpSetSN,
				btnAmpSetSNText,
				btnAmpManualCustom,
				btnAmpPanel1,
				btnAmpPanel2,
				btnAmpPanel3,
				btnAmpPanel4,
				btnAmpSetManuf,
				btnAmpSetModel,
				cbxAmpFault,
				cbxAmpInterlock,
				cbxAmpLocked,
				cbxAmpOperate,
				cbxAmpWaitSRQ,
				btnAmpDemoOff,
				btnAmpDemoOn,
				btnAmpDemoCheck,
				btnAmpCalRead,
				btnAmpCalApply,
				btnAmpClearTemp,
				btnAmpStartupStateGet };
			
			foreach (Control ctrl in ConnectButtonsArray)
				ctrl.Enabled = state;
		}

		/// <summary>
		/// The caller has already evaluated `s`, so clearing and pumping messages only blanks the
		/// box briefly. This makes a repeated identical answer still show a visible refresh.
		/// </summary>
		private void AmpShowQuery(string s)
		{
			tbxAmpResponse.Text = "";
			Application.DoEvents();
			tbxAmpResponse.Text = s;
		}
		
		/// <summary>
		/// Here the box is blanked before `amp.Command` runs, so it stays empty during the command.
		/// An empty response leaves it empty.
		/// </summary>
		public void AmpSendCommand(string s)
		{
			tbxAmpResponse.Text = "";
			Application.DoEvents();
			string response = amp.Command(s);
			if (response != "") {
				tbxAmpResponse.Text = response;
			}
		}
		
		/// <summary>
		/// Mirrors the checkbox into `amp.WaitSRQ` and switches serial polling on or off to match.
		/// </summary>
		private void AmpWaitSRQ(System.Object sender, System.EventArgs e)
		{
			amp.WaitSRQ = cbxAmpWaitSRQ.Checked;
			if (cbxAmpWaitSRQ.Checked) {
				amp.SerialPollEnable(true);
			} else {
				amp.SerialPollEnable(false);
			}
		}

		private void UpdateAdaptors()
		{
			// A call made while a rebuild is in progress returns at once, instead of clearing and
			// refilling the list underneath it.
			if (in_update_adaptors)
				return;

			in_update_adaptors = true;
			List<string> slist;
			bool enablesave = true;
			int found = 0;

			lbxAmpDevice.Items.Clear();
			slist = amp.Enumerate();
			// A null list is reported as 0 devices and leaves the list box empty.
			System.Console.WriteLine("Found " + (slist?.Count ?? 0) + " devices");
			if (slist != null) {
				foreach (string s in slist) {
					if (s != null) {
						lbxAmpDevice.Items.Add(s);
						// Each entry equal to the stored board id is selected, so with duplicates
						// the last match stays selected. A settings read error shows a message,
						// stops matching for the remaining entries and skips reloading the update
						// rate.
						if (enablesave) {
							try {
								if (AmplifierControl.Properties.Settings.Default.AmpBoardId == s) {
									lbxAmpDevice.SelectedIndex = lbxAmpDevice.Items.Count - 1;
									found += 1;
								}
							} catch (Exception ex) {
								MessageBox.Show("Settings are corrupt :" + ex.Message);
								enablesave = false;
							}
						} 
					} 
				} 
			}

			if (enablesave) {
				try {
					// Assigning a value outside the control's Minimum..Maximum throws, which is
					// reported as corrupt settings.
					nudAmpUpdateTime.Value = AmplifierControl.Properties.Settings.Default.UpdateRate;
				} catch {
					MessageBox.Show("Settings are corrupt");
					enablesave = false;
				}
			}
			in_update_adaptors = false;
		}

		private void ShowButtons(int type)
		{
			// Type 1 shows only the GSI buttons. Any other value shows the standard set and hides
			// the GSI set.
			System.Windows.Forms.Control[] StandardButtons = { btnAmpSupplyA, btnAmpSupplyB, btnAmpSupplyC, btnAmpPower, btnAmpReflected, btnAmpInterlock, btnAmpParallelPoll, cbxAmpWaitSRQ, btnAmpLockedGet, btnAmpLock, btnAmpUnlock };
			System.Windows.Forms.Control[] GsiButtons = { btnAmpGsiFLoc, btnAmpGsiFTrip, btnAmpGsiStatus, btnAmpGsiCurrent };

			if (type == 1) {
				foreach (Control ctrl in StandardButtons)
					ctrl.Visible = false;
				foreach (Control ctrl in GsiButtons)
					ctrl.Visible = true;
			} else {
				foreach (Control ctrl in StandardButtons)
					ctrl.Visible = true;
				foreach (Control ctrl in GsiButtons)
					ctrl.Visible = false;
			}
		}

		private void ShowHelp(string text, string title)
		{
			// Each call opens a new non-modal window. The replace turns the four-character text
			// `\r\n` in the device reply into real line breaks.
			HelpForm help_form = new HelpForm();
			help_form.tbxResponse.Text = text.Replace("\\r\\n", Environment.NewLine);
			help_form.Text = title;
			help_form.Show();
		}

		private void AmpIdentify(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Identification);
		}

		private void AmpType(System.Object sender, System.EventArgs e)
		{
			// The type is read as comma-separated fields, and a second field containing "GSI"
			// selects the GSI buttons. For example, "A,GSI-1,B" gives type 1. Fewer than two
			// fields or a null type throws inside the try and falls back to the standard buttons.
			String type = amp.Type;
			AmpShowQuery(type);
			try {
				if (type.Split(',')[1].Contains("GSI"))
					ShowButtons(1);
				else
					ShowButtons(0);
			} catch {
				ShowButtons(0);
			}
		}

		private void AmpUptime(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Uptime);
		}
		
		private void AmpRuntime(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Runtime);
		}

		private void AmpTemp(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Temp);
		}

		private void btnSupplyA_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.SupplyA);
		}

		private void btnSupplyB_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.SupplyB);
		}

		private void btnSupplyC_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.SupplyC);
		}

		private void btnPower_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Power);
		}


		private void btnReflected_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Reflected);
		}

		private void btnOper_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Operate);
		}


		private void btnFault_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Fault);
		}


		private void btnInterlock_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Interlock);
		}


		private void AmpSerPoll(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.SerialPoll());
		}


		private void AmpLockedGet(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Locked);
		}

		/// <summary>
		/// Writes "1" or "0", waits 100 ms, then reads the state back and sets the checkbox to what
		/// the device reports. The read-back is compared numerically, so "1" and "1.0" both count
		/// as on. If it differs, changing `Checked` raises this handler again.
		/// </summary>
		private void cbxAmpStartupState_CheckedChanged(System.Object sender, System.EventArgs e)
		{
			if (cbxAmpStartupState.Checked) {
				amp.BootState = "1";
			} else {
				amp.BootState = "0";
			}
			Thread.Sleep(100);
			if (Convert.ToDouble(amp.BootState) == 1) {
				cbxAmpStartupState.Checked = true;
			} else {
				cbxAmpStartupState.Checked = false;
			}
		}

		private void btnAmpStartupStateGet_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.BootState);
		}

		private void btnHelp_Click(System.Object sender, System.EventArgs e)
		{
			ShowHelp(amp.Query("help_all"), "Help for command set");
		}

		private void HelpList(System.Object sender, System.EventArgs e)
		{
			ShowHelp(amp.Query("list"), "List of commands");
		}

		private void GpibModeChk(System.Object sender, System.EventArgs e)
		{
			// The state is taken from whichever checkbox raised the event.
			var obj = (CheckBox)sender;
			amp.GpibMode = obj.Checked ? "1" : "0";
		}

		private void btnAmpGsiFLoc_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Query("F_LOC?"));
		}

		private void btnAmpGsiFTrip_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Query("F_TRIP?"));
		}

		private void btnAmpGsiStatus_Click(System.Object sender, System.EventArgs e)
		{
			AmpShowQuery(amp.Query("STATUS?"));
		}

		private void btnOperate_Click(System.Object sender, System.EventArgs e)
		{
			AmpSendCommand("UNMUTE");
		}


		private void btnMute_Click(System.Object sender, System.EventArgs e)
		{
			AmpSendCommand("MUTE");
		}

		private void btnStandby_Click(System.Object sender, System.EventArgs e)
		{
			AmpSendCommand("STANDBY");
		}

		/// <summary>
		/// Unlike the startup-state box, the lock state is written without reading it back.
		/// </summary>
		private void cbxAmpLocked_CheckedChanged(System.Object sender, System.EventArgs e)
		{
			if (cbxAmpLocked.Checked)
				amp.Locked ="1";
			else
				amp.Locked="0";
		}

        private void AmpSDC(System.Object sender, System.EventArgs e)
        {
			tbxAmpResponse.Text = amp.DeviceClear();
        }

		private void AmpIFC(System.Object sender, System.EventArgs e)
		{
			tbxAmpResponse.Text = amp.InterfaceClear();
		}

		private void btnAmpUnlock_Click(System.Object sender, System.EventArgs e)
		{
			amp.Locked = "0";
		}

		private void btnAmpLock_Click(System.Object sender, System.EventArgs e)
		{
			amp.Locked="1";
		}

		private void btnAmpPanel1_Click(System.Object sender, System.EventArgs e)
		{
			// The panel buttons send remote key numbers 1 to 4.
			amp.RemoteKey = 1;
		}

		private void bntAmpPanel2_Click(System.Object sender, System.EventArgs e)
		{
			amp.RemoteKey = 2;
		}

		private void bntAmpPanel3_Click(System.Object sender, System.EventArgs e)
		{
			amp.RemoteKey = 3;
		}

		private void bntAmpPanel4_Click(System.Object sender, System.EventArgs e)
		{
			amp.RemoteKey = 4;
		}

		private void btnAmpManualCustom_Click(System.Object sender, System.EventArgs e)
		{
			// Unlike `AmpShowQuery`, the box is blanked before the query runs, so it stays empty
			// while waiting and after an empty reply.
			tbxAmpResponse.Text = "";
			Application.DoEvents();
			string response = amp.Query(tbxAmpManualCustom.Text);
			if (response != "")
			{
				tbxAmpResponse.Text = response;
			}
		}

		private void tbxAmpManualCustom_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Enter (carriage return) in the custom box acts like pressing the send button.
			if (e.KeyChar == '\r')
			{
				btnAmpManualCustom_Click(sender, e);
			}
		}

		private void SetSN(System.Object sender, System.EventArgs e)
		{
			// Sends the numeric control's decimal value as text. Internal commands report into the
			// internal response box, not the main one.
			tbxAmpInternalResponse.Text = amp.SetSN(nudAmpSerialNumber.Value.ToString());
		}

		private void SetSNText(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.SetSNText(txtAmpSerialNumberText.Text);
		}

		private void ClearTime(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.ClearTime();
		}

		private void ClearAll(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.ClearAll();
		}

		private void btnAmpClearTemp_Click(object sender, EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.ClearTemp();
		}

		private void AmpSetManuf(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.SetManuf(tbxAmpSetMnuf.Text);
		}

		private void AmpSetModel(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.SetModel(tbxAmpSetModel.Text);
		}

		private void btnAmpDemoOff_Click(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.SetDemo("0");
		}

		private void btnAmpDemoOn_Click(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.SetDemo("1");
		}

		private void btnAmpDemoCheck_Click(System.Object sender, System.EventArgs e)
		{
			tbxAmpInternalResponse.Text = amp.Demo;
		}

		private void HelpInternal(System.Object sender, System.EventArgs e)
		{
			ShowHelp(amp.Query("help_vulcan"), "Internal command set help");
		}

		private void CalibrateTabSelected()
		{
			// Unlike `AmpType`, a GSI device is recognised here only when the type has exactly
			// three fields and the second contains "GSI". For example, "A,GSI" counts as GSI there
			// but as standard here.
			String type = amp.Type;
			System.Windows.Forms.Control[] StandardInputs = { 
				nudAmpScaleFwd,
				nudAmpScaleFwd2,
				nudAmpScaleRef, 
				nudAmpScaleRef2, 
				nudAmpOutputLimit, 
				nudAmpTempLimit, 
				nudAmpCooltime, 
				nudAmpFanTemp, 
				btnAmpCalRead, 
				btnAmpCalApply };
			System.Windows.Forms.Control[] GsiInputs = { btnAmpGsiFLoc, btnAmpGsiFTrip, btnAmpGsiStatus, btnAmpGsiCurrent };
			if (type.Split(',').Length == 3 && type.Split(',')[1].Contains("GSI")) {
				// GSI device
				foreach (Control ctrl in StandardInputs)
					ctrl.Visible = false;
				foreach (Control ctrl in GsiInputs)
					ctrl.Visible = true;

				// For GSI devices the seven calibration rows are relabelled for thresholds, forget
				// time and temperature limit.
				lblAmpCal1.Text = "Threshold Mod Current Sense";
				lblAmpCal2.Text = "Threshold Mod Fault/Enable";
				lblAmpCal3.Text = "Threshold PSU OverTemp";
				lblAmpCal4.Text = "Threshold PSU PowerFail";
				lblAmpCal5.Text = "Forget time";
				lblAmpCal6.Text = "Temperature limit";
				lblAmpCal7.Text = "" ;
				lblAmpCal5_2.Text = "x10mS";
				lblAmpCal6_2.Text = "";
				lblAmpCal7_2.Text = "";

			} else {
				// Standard Sydelin
				foreach (Control ctrl in StandardInputs)
					ctrl.Visible = true;
				foreach (Control ctrl in GsiInputs)
					ctrl.Visible = false;

				// Standard devices use forward and reflected scale rows plus output limit,
				// temperature limit and cool down time, with their units.
				lblAmpCal1.Text = "Forward Scale";
				lblAmpCal2.Text = "";
				lblAmpCal3.Text = "Reflected Scale";
				lblAmpCal4.Text = "";
				lblAmpCal5.Text = "Output limit";
				lblAmpCal6.Text = "Temperature limit";
				lblAmpCal7.Text = "Cool down time";
				lblAmpCal5_2.Text = "% total fwd+ref";
				lblAmpCal6_2.Text = "degrees Celsius";
				lblAmpCal7_2.Text = "x 100mS";
			}
		}

		private void btnAmpCalRead_Click(System.Object sender, System.EventArgs e)
		{
			float scaleFwd;
			float scaleFwd2;
			float scaleRef;
			float scaleRef2;
			int outputLimit;
			int tempLimit;
			int coolTime;
			int fanTemp;
			// The boxes are filled only if all eight values read back and parse, using the current
			// culture. Any failure leaves every box unchanged with no message.
			if (float.TryParse(amp.ScaleFwd, out scaleFwd) && float.TryParse(amp.ScaleFwd2, out scaleFwd2) && float.TryParse(amp.ScaleRef, out scaleRef) && float.TryParse(amp.ScaleRef2, out scaleRef2) && int.TryParse(amp.OutputLimit, out outputLimit) && int.TryParse(amp.TemperatureLimit, out tempLimit) && int.TryParse(amp.CoolDownTime, out coolTime) && int.TryParse(amp.FanTemperature, out fanTemp)) {
				// Assigning a value outside a control's Minimum..Maximum throws. The message is
				// shown, and boxes assigned before that point keep their new values.
				try {
					nudAmpCooltime.Value = coolTime;
					nudAmpScaleFwd.Value = (decimal)scaleFwd;
					nudAmpScaleFwd2.Value = (decimal)scaleFwd2;
					nudAmpScaleRef.Value = (decimal)scaleRef;
					nudAmpScaleRef2.Value = (decimal)scaleRef2;
					nudAmpOutputLimit.Value = outputLimit;
					nudAmpTempLimit.Value = tempLimit;
					nudAmpCooltime.Value = coolTime;
					nudAmpFanTemp.Value = fanTemp;
				} catch (Exception ex) {
					tbxAmpCalibrateResponse.Text = ex.Message;
				}
			}
		}

		private void btnAmpCalApply_Click(System.Object sender, System.EventArgs e)
		{
			decimal retval;
			//Update all only if the read values match the ones that are on GUI
			//It is there to prevent data rewrite if we did not read fresh values
			if (Decimal.TryParse(amp.ScaleFwd, out retval) && retval != nudAmpScaleFwd.Value) {
				amp.ScaleFwd = nudAmpScaleFwd.Value.ToString();
			}
			if (Decimal.TryParse(amp.ScaleFwd2, out retval) && retval != nudAmpScaleFwd2.Value) {
				amp.ScaleFwd2 = nudAmpScaleFwd2.Value.ToString();
			}
			if (Decimal.TryParse(amp.ScaleRef, out retval) && retval != nudAmpScaleRef.Value) {
				amp.ScaleRef = nudAmpScaleRef.Value.ToString();
			}
			if (Decimal.TryParse(amp.ScaleRef2, out retval) && retval != nudAmpScaleRef2.Value) {
				amp.ScaleRef2 = nudAmpScaleRef2.Value.ToString();
			}
			// These four values are written unconditionally, whatever the device currently holds.
			amp.CoolDownTime = nudAmpCooltime.Value.ToString();
			amp.OutputLimit =nudAmpOutputLimit.Value.ToString();
			amp.TemperatureLimit =nudAmpTempLimit.Value.ToString();
			amp.FanTemperature = nudAmpFanTemp.Value.ToString();

		}

		private void btnAmpUpdate_Click(System.Object sender, System.EventArgs e)
		{
			AmpUpdateEnter();
			// `upd` can still be null after `AmpUpdateEnter` when the adaptor name matches neither
			// USB nor COM, so start is skipped then.
			upd?.UpdateStart();
		}

		private void btnAmpBootload_Click(System.Object sender, System.EventArgs e)
		{
			AmpUpdateEnter();
		}

		/// <summary>
		/// The bootloader is started only when `Check` leaves a message not starting with "Error".
		/// `amp` is closed in every case, and any previous updater is disposed before a new one is
		/// chosen.
		/// </summary>
		private void AmpUpdateEnter()
		{
			string errmsg = "";
			amp.Check(ref errmsg);
			if (!errmsg.StartsWith("Error")) {
				amp.StartBootloader();
			}
			amp.Close();
			if (upd != null) {
				upd.Dispose();
				upd = null;
			}
			if (lbxAmpDevice.SelectedItem != null) {
				// An adaptor name starting with "USB" gets the USB updater, and one containing
				// "COM" gets the RS422 updater. Both receive the selected name, the log list, the
				// progress bar and the three state callbacks.
				if (amp.AdaptorName().StartsWith("USB")) {
					upd = new UpdaterUSB32(lbxAmpDevice.SelectedItem.ToString(), lbxAmpUpdateListbox, progbarAmpUpdate, AmpUpdaterEnabled, AmpUpdaterBusy, AmpUpdaterDisabled);
				} else if (amp.AdaptorName().Contains("COM")) {
					upd = new UpdaterRS422(lbxAmpDevice.SelectedItem.ToString(), lbxAmpUpdateListbox, progbarAmpUpdate, AmpUpdaterEnabled, AmpUpdaterBusy, AmpUpdaterDisabled);
				}
			} else {
				//Create empty USB device updater. No update possible.
				upd = new UpdaterUSB32("", lbxAmpUpdateListbox, progbarAmpUpdate, AmpUpdaterEnabled, AmpUpdaterBusy, AmpUpdaterDisabled);
			}
		}

		private void btnAmpUpdateQuery_Click(System.Object sender, System.EventArgs e)
		{
			// These step buttons act on the updater created by `AmpUpdateEnter`.
			upd.QueryStart();
		}

		private void btnAmpUpdateOpenHexfile_Click(System.Object sender, System.EventArgs e)
		{
			upd.OpenHexFile();
		}

		private void btnAmpUpdateReset_Click(System.Object sender, System.EventArgs e)
		{
			upd.ResetDevice();
		}

		private void btnAmpUpdateErase_Click(System.Object sender, System.EventArgs e)
		{
			upd.EraseDevice();
		}

		private void btnAmpUpdateProgram_Click(System.Object sender, System.EventArgs e)
		{
			upd.ProgramVerify();
		}

		private void btnAmpUpdateVerify_Click(System.Object sender, System.EventArgs e)
		{
			upd.Verify();
		}

		private void btnAmpUpdateStopBootload_Click(System.Object sender, System.EventArgs e)
		{
			AmpUpdateLeave();
		}

		private void AmpUpdateLeave()
		{
			// Disposes and clears the current updater.
			if (upd != null) {
				upd.Dispose();
				upd = null;
			}
		}

		/// <summary>
		/// Idle state: only the start button is usable. The stop button is left as it is.
		/// </summary>
		private void AmpUpdaterDisabled()
		{
			//Not started
			btnAmpUpdateStart.Enabled = true;
			btnAmpUpdateQuery.Enabled = false;
			btnAmpUpdateOpenHexfile.Enabled = false;
			btnAmpUpdateErase.Enabled = false;
			btnAmpUpdateProgram.Enabled = false;
			btnAmpUpdateVerify.Enabled = false;
			btnAmpUpdateReset.Enabled = false;

		}

		/// <summary>
		/// Ready state: every step button and stop are enabled, and the update tab is brought to
		/// the front.
		/// </summary>
		private void AmpUpdaterEnabled()
		{
			//Basic bootloader mode with guided process
			btnAmpUpdateStart.Enabled = false;
			btnAmpUpdateQuery.Enabled = true;
			btnAmpUpdateOpenHexfile.Enabled = true;
			btnAmpUpdateErase.Enabled = true;
			btnAmpUpdateProgram.Enabled = true;
			btnAmpUpdateVerify.Enabled = true;
			btnAmpUpdateReset.Enabled = true;
			btnAmpUpdateStop.Enabled = true;
			this.tcAmpMode.SelectedTab = tabAmpUpdate;
		}

		/// <summary>
		/// Busy state: every step button, including start, is disabled. Stop is not touched, so it
		/// keeps the enabled state set by `AmpUpdaterEnabled`.
		/// </summary>
		private void AmpUpdaterBusy()
		{
			//Busy doing something
			btnAmpUpdateStart.Enabled = false;
			btnAmpUpdateQuery.Enabled = false;
			btnAmpUpdateOpenHexfile.Enabled = false;
			btnAmpUpdateErase.Enabled = false;
			btnAmpUpdateProgram.Enabled = false;
			btnAmpUpdateVerify.Enabled = false;
			btnAmpUpdateReset.Enabled = false;
			this.tcAmpMode.SelectedTab = tabAmpUpdate;
		}

	}
}
