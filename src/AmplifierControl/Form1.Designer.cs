namespace AmplifierControl
{
    partial class Form1
    {
        /// <summary>
        /// Creates the form's controls. Shared controls take their place, size and text
        /// from the Visual Basic designer (src/Form1.designer.vb).
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.gbxAmpInterface = new System.Windows.Forms.GroupBox();
            this.btnAmpScan = new System.Windows.Forms.Button();
            this.lbxAmpDevice = new System.Windows.Forms.ListBox();
            this.tbxAmpStatus = new System.Windows.Forms.TextBox();
            this.btnAmpSDC = new System.Windows.Forms.Button();
            this.btnAmpIFC = new System.Windows.Forms.Button();
            this.tmrStatus = new System.Windows.Forms.Timer(this.components);
            this.LogSaveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.tmrLogUpdate = new System.Windows.Forms.Timer(this.components);
            this.tcAmpMode = new System.Windows.Forms.TabControl();
            this.tabAmpPanel = new System.Windows.Forms.TabPage();
            this.pbxAmpGsiPanel = new System.Windows.Forms.PictureBox();
            this.pbxAmpLocalLockout = new System.Windows.Forms.PictureBox();
            this.pbxAmpFault = new System.Windows.Forms.PictureBox();
            this.Label34 = new System.Windows.Forms.Label();
            this.Label33 = new System.Windows.Forms.Label();
            this.lblAmpInterlock = new System.Windows.Forms.Label();
            this.pbxAmpInterlock = new System.Windows.Forms.PictureBox();
            this.pbxAmpButton = new System.Windows.Forms.PictureBox();
            this.btnAmpPanel4 = new System.Windows.Forms.Button();
            this.btnAmpPanel3 = new System.Windows.Forms.Button();
            this.btnAmpPanel2 = new System.Windows.Forms.Button();
            this.btnAmpPanel1 = new System.Windows.Forms.Button();
            this.pbxAmpDisplay = new System.Windows.Forms.PictureBox();
            this.tabAmpManual = new System.Windows.Forms.TabPage();
            this.GroupBox5 = new System.Windows.Forms.GroupBox();
            this.btnAmpGsiCurrent = new System.Windows.Forms.Button();
            this.btnAmpGsiStatus = new System.Windows.Forms.Button();
            this.btnAmpGsiFTrip = new System.Windows.Forms.Button();
            this.btnAmpGsiFLoc = new System.Windows.Forms.Button();
            this.btnAmpType = new System.Windows.Forms.Button();
            this.cbxAmpStartupState = new System.Windows.Forms.CheckBox();
            this.btnAmpStartupStateGet = new System.Windows.Forms.Button();
            this.btnAmpStandby2 = new System.Windows.Forms.Button();
            this.tbxAmpManualCustom = new System.Windows.Forms.TextBox();
            this.btnAmpManualCustom = new System.Windows.Forms.Button();
            this.btnAmpLockedGet = new System.Windows.Forms.Button();
            this.btnAmpUnlock = new System.Windows.Forms.Button();
            this.btnAmpLock = new System.Windows.Forms.Button();
            this.cbxAmpWaitSRQ = new System.Windows.Forms.CheckBox();
            this.btnAmpOper = new System.Windows.Forms.Button();
            this.btnAmpSupplyC = new System.Windows.Forms.Button();
            this.btnAmpSupplyB = new System.Windows.Forms.Button();
            this.btnAmpSupplyA = new System.Windows.Forms.Button();
            this.btnAmpTemp = new System.Windows.Forms.Button();
            this.btnAmpParallelPoll = new System.Windows.Forms.Button();
            this.btnAmpSerialPoll = new System.Windows.Forms.Button();
            this.btnAmpInterlock = new System.Windows.Forms.Button();
            this.btnAmpFault = new System.Windows.Forms.Button();
            this.btnAmpReflected = new System.Windows.Forms.Button();
            this.btnAmpPower = new System.Windows.Forms.Button();
            this.btnAmpMute = new System.Windows.Forms.Button();
            this.btnAmpUnmute = new System.Windows.Forms.Button();
            this.btnAmpRuntime = new System.Windows.Forms.Button();
            this.btnAmpUptime = new System.Windows.Forms.Button();
            this.btnAmpIdentify = new System.Windows.Forms.Button();
            this.GroupBox6 = new System.Windows.Forms.GroupBox();
            this.tbxAmpResponse = new System.Windows.Forms.TextBox();
            this.tabAmpInternal = new System.Windows.Forms.TabPage();
            this.GroupBox7 = new System.Windows.Forms.GroupBox();
            this.tbxAmpInternalResponse = new System.Windows.Forms.TextBox();
            this.gbxInternal = new System.Windows.Forms.GroupBox();
            this.txtAmpSerialNumberText = new System.Windows.Forms.TextBox();
            this.btnAmpSetSNText = new System.Windows.Forms.Button();
            this.btnAmpClearTemp = new System.Windows.Forms.Button();
            this.btnAmpDemoCheck = new System.Windows.Forms.Button();
            this.btnAmpDemoOn = new System.Windows.Forms.Button();
            this.btnAmpDemoOff = new System.Windows.Forms.Button();
            this.tbxAmpSetModel = new System.Windows.Forms.TextBox();
            this.tbxAmpSetMnuf = new System.Windows.Forms.TextBox();
            this.btnAmpSetModel = new System.Windows.Forms.Button();
            this.btnAmpSetManuf = new System.Windows.Forms.Button();
            this.nudAmpSerialNumber = new System.Windows.Forms.NumericUpDown();
            this.btnAmpClearTime = new System.Windows.Forms.Button();
            this.btnAmpSetSN = new System.Windows.Forms.Button();
            this.tabAmpCalibrate = new System.Windows.Forms.TabPage();
            this.GroupBox9 = new System.Windows.Forms.GroupBox();
            this.tbxAmpCalibrateResponse = new System.Windows.Forms.TextBox();
            this.GroupBox8 = new System.Windows.Forms.GroupBox();
            this.lblAmpCal4 = new System.Windows.Forms.Label();
            this.lblAmpCal2 = new System.Windows.Forms.Label();
            this.lblAmpCal6_2 = new System.Windows.Forms.Label();
            this.nudAmpTempLimit = new System.Windows.Forms.NumericUpDown();
            this.lblAmpCal6 = new System.Windows.Forms.Label();
            this.lblAmpCal5_2 = new System.Windows.Forms.Label();
            this.lblAmpCal7_2 = new System.Windows.Forms.Label();
            this.nudAmpOutputLimit = new System.Windows.Forms.NumericUpDown();
            this.lblAmpCal5 = new System.Windows.Forms.Label();
            this.nudAmpCooltime = new System.Windows.Forms.NumericUpDown();
            this.nudAmpScaleFwd = new System.Windows.Forms.NumericUpDown();
            this.nudAmpScaleRef = new System.Windows.Forms.NumericUpDown();
            this.lblAmpCal7 = new System.Windows.Forms.Label();
            this.lblAmpCal3 = new System.Windows.Forms.Label();
            this.lblAmpCal1 = new System.Windows.Forms.Label();
            this.tabAmpAuto = new System.Windows.Forms.TabPage();
            this.tbxAmpCustomAuto = new System.Windows.Forms.TextBox();
            this.tbxAmpCustomAutoQuery = new System.Windows.Forms.TextBox();
            this.pbxAmpStatusPicture = new System.Windows.Forms.PictureBox();
            this.cbxAmpAutoErrorBehaviour = new System.Windows.Forms.CheckBox();
            this.cbxAmpLocked = new System.Windows.Forms.CheckBox();
            this.btnAmpStandby = new System.Windows.Forms.Button();
            this.tbxAmpTemperature = new System.Windows.Forms.TextBox();
            this.Label38 = new System.Windows.Forms.Label();
            this.cbxAmpOperate = new System.Windows.Forms.CheckBox();
            this.cbxAmpInterlock = new System.Windows.Forms.CheckBox();
            this.cbxAmpFault = new System.Windows.Forms.CheckBox();
            this.lblAmpSerPoll = new System.Windows.Forms.Label();
            this.tbxAmpSerPoll = new System.Windows.Forms.TextBox();
            this.Label43 = new System.Windows.Forms.Label();
            this.Label44 = new System.Windows.Forms.Label();
            this.nudAmpUpdateTime = new System.Windows.Forms.NumericUpDown();
            this.tbxAmpReflected = new System.Windows.Forms.TextBox();
            this.lblAmpReflected = new System.Windows.Forms.Label();
            this.tbxAmpPower = new System.Windows.Forms.TextBox();
            this.lblAmpPower = new System.Windows.Forms.Label();
            this.tbxAmpRuntime = new System.Windows.Forms.TextBox();
            this.Label47 = new System.Windows.Forms.Label();
            this.tbxAmpUptime = new System.Windows.Forms.TextBox();
            this.Label48 = new System.Windows.Forms.Label();
            this.Label49 = new System.Windows.Forms.Label();
            this.tbxAmpIdentify = new System.Windows.Forms.TextBox();
            this.tabAmpDebug = new System.Windows.Forms.TabPage();
            this.tbxAmpList = new System.Windows.Forms.TextBox();
            this.btnAmpList = new System.Windows.Forms.Button();
            this.tabAmpUpdate = new System.Windows.Forms.TabPage();
            this.btnAmpUpdateVerify = new System.Windows.Forms.Button();
            this.btnAmpUpdateQuery = new System.Windows.Forms.Button();
            this.btnAmpUpdateProgram = new System.Windows.Forms.Button();
            this.btnAmpUpdateErase = new System.Windows.Forms.Button();
            this.btnAmpUpdateReset = new System.Windows.Forms.Button();
            this.progbarAmpUpdate = new System.Windows.Forms.ProgressBar();
            this.lbxAmpUpdateListbox = new System.Windows.Forms.ListBox();
            this.btnAmpUpdateStop = new System.Windows.Forms.Button();
            this.btnAmpUpdateOpenHexfile = new System.Windows.Forms.Button();
            this.btnAmpUpdateStart = new System.Windows.Forms.Button();
            this.tabAbout = new System.Windows.Forms.TabPage();
            this.lblVersionLabel = new System.Windows.Forms.Label();
            this.lblAboutVersion = new System.Windows.Forms.Label();
            this.lblAboutCompanyLabel = new System.Windows.Forms.Label();
            this.lblAboutCompany = new System.Windows.Forms.Label();
            this.lblAboutProductLabel = new System.Windows.Forms.Label();
            this.lblAboutProduct = new System.Windows.Forms.Label();
            this.lblAboutDateLabel = new System.Windows.Forms.Label();
            this.lblAboutDate = new System.Windows.Forms.Label();
            this.btnAmpUpdate = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnHelpList = new System.Windows.Forms.Button();
            this.btnHelpInternal = new System.Windows.Forms.Button();
            this.btnAmpClearAll = new System.Windows.Forms.Button();
            this.cbxAmpGpibMode = new System.Windows.Forms.CheckBox();
            this.Label35 = new System.Windows.Forms.Label();
            this.tbxAmpErrorCount = new System.Windows.Forms.TextBox();
            this.btnAmpCalRead = new System.Windows.Forms.Button();
            this.btnAmpCalApply = new System.Windows.Forms.Button();
            this.nudAmpScaleFwd2 = new System.Windows.Forms.NumericUpDown();
            this.nudAmpScaleRef2 = new System.Windows.Forms.NumericUpDown();
            this.nudAmpFanTemp = new System.Windows.Forms.NumericUpDown();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.gbxAmpInterface.SuspendLayout();
            this.tcAmpMode.SuspendLayout();
            this.tabAmpPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpGsiPanel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpLocalLockout)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpFault)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpInterlock)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpButton)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpDisplay)).BeginInit();
            this.tabAmpManual.SuspendLayout();
            this.GroupBox5.SuspendLayout();
            this.GroupBox6.SuspendLayout();
            this.tabAmpInternal.SuspendLayout();
            this.GroupBox7.SuspendLayout();
            this.gbxInternal.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpSerialNumber)).BeginInit();
            this.tabAmpCalibrate.SuspendLayout();
            this.GroupBox9.SuspendLayout();
            this.GroupBox8.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpTempLimit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpOutputLimit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpCooltime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpScaleFwd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpScaleRef)).BeginInit();
            this.tabAmpAuto.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpStatusPicture)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpUpdateTime)).BeginInit();
            this.tabAmpDebug.SuspendLayout();
            this.tabAmpUpdate.SuspendLayout();
            this.SuspendLayout();
            //
            // gbxAmpInterface
            //
            this.gbxAmpInterface.Controls.Add(this.btnAmpScan);
            this.gbxAmpInterface.Controls.Add(this.lbxAmpDevice);
            this.gbxAmpInterface.Controls.Add(this.tbxAmpStatus);
            this.gbxAmpInterface.Controls.Add(this.btnAmpSDC);
            this.gbxAmpInterface.Controls.Add(this.btnAmpIFC);
            this.gbxAmpInterface.Location = new System.Drawing.Point(6, 6);
            this.gbxAmpInterface.Name = "gbxAmpInterface";
            this.gbxAmpInterface.Size = new System.Drawing.Size(390, 100);
            this.gbxAmpInterface.Text = "Interface";
            this.gbxAmpInterface.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.btnAmpSDC.BringToFront();
            this.btnAmpIFC.BringToFront();
            //
            // btnAmpScan
            //
            this.btnAmpScan.Location = new System.Drawing.Point(7, 36);
            this.btnAmpScan.Name = "btnAmpScan";
            this.btnAmpScan.Size = new System.Drawing.Size(75, 23);
            this.btnAmpScan.Text = "Scan";
            //
            // lbxAmpDevice
            //
            this.lbxAmpDevice.Location = new System.Drawing.Point(88, 15);
            this.lbxAmpDevice.Name = "lbxAmpDevice";
            this.lbxAmpDevice.Size = new System.Drawing.Size(188, 43);
            //
            // tbxAmpStatus
            //
            this.tbxAmpStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 6.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbxAmpStatus.Location = new System.Drawing.Point(6, 72);
            this.tbxAmpStatus.Name = "tbxAmpStatus";
            this.tbxAmpStatus.Size = new System.Drawing.Size(369, 17);
            //
            // btnAmpSDC
            //
            this.btnAmpSDC.Location = new System.Drawing.Point(282, 43);
            this.btnAmpSDC.Name = "btnAmpSDC";
            this.btnAmpSDC.Size = new System.Drawing.Size(93, 23);
            this.btnAmpSDC.Text = "Device Clear";
            //
            // btnAmpIFC
            //
            this.btnAmpIFC.Location = new System.Drawing.Point(282, 15);
            this.btnAmpIFC.Name = "btnAmpIFC";
            this.btnAmpIFC.Size = new System.Drawing.Size(93, 23);
            this.btnAmpIFC.Text = "Interface Clear";
            //
            // tcAmpMode
            //
            this.tcAmpMode.Controls.Add(this.tabAmpPanel);
            this.tcAmpMode.Controls.Add(this.tabAmpManual);
            this.tcAmpMode.Controls.Add(this.tabAmpInternal);
            this.tcAmpMode.Controls.Add(this.tabAmpCalibrate);
            this.tcAmpMode.Controls.Add(this.tabAmpAuto);
            this.tcAmpMode.Controls.Add(this.tabAmpDebug);
            this.tcAmpMode.Controls.Add(this.tabAmpUpdate);
            this.tcAmpMode.Location = new System.Drawing.Point(6, 112);
            this.tcAmpMode.Name = "tcAmpMode";
            this.tcAmpMode.SelectedIndex = 0;
            this.tcAmpMode.Size = new System.Drawing.Size(390, 359);
            this.tcAmpMode.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.tcAmpMode.Controls.Add(this.tabAbout);
            //
            // tabAmpPanel
            //
            this.tabAmpPanel.Controls.Add(this.pbxAmpGsiPanel);
            this.tabAmpPanel.Controls.Add(this.pbxAmpLocalLockout);
            this.tabAmpPanel.Controls.Add(this.pbxAmpFault);
            this.tabAmpPanel.Controls.Add(this.Label34);
            this.tabAmpPanel.Controls.Add(this.Label33);
            this.tabAmpPanel.Controls.Add(this.lblAmpInterlock);
            this.tabAmpPanel.Controls.Add(this.pbxAmpInterlock);
            this.tabAmpPanel.Controls.Add(this.pbxAmpButton);
            this.tabAmpPanel.Controls.Add(this.btnAmpPanel4);
            this.tabAmpPanel.Controls.Add(this.btnAmpPanel3);
            this.tabAmpPanel.Controls.Add(this.btnAmpPanel2);
            this.tabAmpPanel.Controls.Add(this.btnAmpPanel1);
            this.tabAmpPanel.Controls.Add(this.pbxAmpDisplay);
            this.tabAmpPanel.Location = new System.Drawing.Point(4, 22);
            this.tabAmpPanel.Name = "tabAmpPanel";
            this.tabAmpPanel.Padding = new System.Windows.Forms.Padding(3);
            this.tabAmpPanel.Size = new System.Drawing.Size(382, 333);
            this.tabAmpPanel.Text = "Front Panel";
            //
            // pbxAmpGsiPanel
            //
            this.pbxAmpGsiPanel.Location = new System.Drawing.Point(100, 74);
            this.pbxAmpGsiPanel.Name = "pbxAmpGsiPanel";
            this.pbxAmpGsiPanel.Size = new System.Drawing.Size(48, 121);
            //
            // pbxAmpLocalLockout
            //
            this.pbxAmpLocalLockout.Location = new System.Drawing.Point(364, 123);
            this.pbxAmpLocalLockout.Name = "pbxAmpLocalLockout";
            this.pbxAmpLocalLockout.Size = new System.Drawing.Size(15, 15);
            //
            // pbxAmpFault
            //
            this.pbxAmpFault.Location = new System.Drawing.Point(364, 74);
            this.pbxAmpFault.Name = "pbxAmpFault";
            this.pbxAmpFault.Size = new System.Drawing.Size(15, 15);
            //
            // Label34
            //
            this.Label34.AutoSize = true;
            this.Label34.Location = new System.Drawing.Point(385, 125);
            this.Label34.Name = "Label34";
            this.Label34.Size = new System.Drawing.Size(75, 13);
            this.Label34.Text = "Local Lockout";
            //
            // Label33
            //
            this.Label33.AutoSize = true;
            this.Label33.Location = new System.Drawing.Point(385, 76);
            this.Label33.Name = "Label33";
            this.Label33.Size = new System.Drawing.Size(30, 13);
            this.Label33.Text = "Fault";
            //
            // lblAmpInterlock
            //
            this.lblAmpInterlock.AutoSize = true;
            this.lblAmpInterlock.Location = new System.Drawing.Point(385, 99);
            this.lblAmpInterlock.Name = "lblAmpInterlock";
            this.lblAmpInterlock.Size = new System.Drawing.Size(48, 13);
            this.lblAmpInterlock.Text = "Interlock";
            //
            // pbxAmpInterlock
            //
            this.pbxAmpInterlock.Location = new System.Drawing.Point(364, 97);
            this.pbxAmpInterlock.Name = "pbxAmpInterlock";
            this.pbxAmpInterlock.Size = new System.Drawing.Size(15, 15);
            //
            // pbxAmpButton
            //
            this.pbxAmpButton.Location = new System.Drawing.Point(43, 79);
            this.pbxAmpButton.Name = "pbxAmpButton";
            this.pbxAmpButton.Size = new System.Drawing.Size(50, 50);
            //
            // btnAmpPanel4
            //
            this.btnAmpPanel4.Location = new System.Drawing.Point(292, 145);
            this.btnAmpPanel4.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.btnAmpPanel4.Name = "btnAmpPanel4";
            this.btnAmpPanel4.Size = new System.Drawing.Size(64, 23);
            //
            // btnAmpPanel3
            //
            this.btnAmpPanel3.Location = new System.Drawing.Point(228, 145);
            this.btnAmpPanel3.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.btnAmpPanel3.Name = "btnAmpPanel3";
            this.btnAmpPanel3.Size = new System.Drawing.Size(64, 23);
            //
            // btnAmpPanel2
            //
            this.btnAmpPanel2.Location = new System.Drawing.Point(164, 145);
            this.btnAmpPanel2.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.btnAmpPanel2.Name = "btnAmpPanel2";
            this.btnAmpPanel2.Size = new System.Drawing.Size(64, 23);
            //
            // btnAmpPanel1
            //
            this.btnAmpPanel1.Location = new System.Drawing.Point(100, 145);
            this.btnAmpPanel1.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.btnAmpPanel1.Name = "btnAmpPanel1";
            this.btnAmpPanel1.Size = new System.Drawing.Size(64, 23);
            //
            // pbxAmpDisplay
            //
            this.pbxAmpDisplay.Location = new System.Drawing.Point(100, 74);
            this.pbxAmpDisplay.Name = "pbxAmpDisplay";
            this.pbxAmpDisplay.Size = new System.Drawing.Size(256, 64);
            //
            // tabAmpManual
            //
            this.tabAmpManual.Controls.Add(this.GroupBox5);
            this.tabAmpManual.Controls.Add(this.GroupBox6);
            this.tabAmpManual.Location = new System.Drawing.Point(4, 22);
            this.tabAmpManual.Name = "tabAmpManual";
            this.tabAmpManual.Padding = new System.Windows.Forms.Padding(3);
            this.tabAmpManual.Size = new System.Drawing.Size(382, 333);
            this.tabAmpManual.Text = "Manual";
            //
            // GroupBox5
            //
            this.GroupBox5.AutoSize = true;
            this.GroupBox5.Controls.Add(this.btnAmpGsiCurrent);
            this.GroupBox5.Controls.Add(this.btnAmpGsiStatus);
            this.GroupBox5.Controls.Add(this.btnAmpGsiFTrip);
            this.GroupBox5.Controls.Add(this.btnAmpGsiFLoc);
            this.GroupBox5.Controls.Add(this.btnAmpType);
            this.GroupBox5.Controls.Add(this.cbxAmpStartupState);
            this.GroupBox5.Controls.Add(this.btnAmpStartupStateGet);
            this.GroupBox5.Controls.Add(this.btnAmpStandby2);
            this.GroupBox5.Controls.Add(this.tbxAmpManualCustom);
            this.GroupBox5.Controls.Add(this.btnAmpManualCustom);
            this.GroupBox5.Controls.Add(this.btnAmpLockedGet);
            this.GroupBox5.Controls.Add(this.btnAmpUnlock);
            this.GroupBox5.Controls.Add(this.btnAmpLock);
            this.GroupBox5.Controls.Add(this.cbxAmpWaitSRQ);
            this.GroupBox5.Controls.Add(this.btnAmpOper);
            this.GroupBox5.Controls.Add(this.btnAmpSupplyC);
            this.GroupBox5.Controls.Add(this.btnAmpSupplyB);
            this.GroupBox5.Controls.Add(this.btnAmpSupplyA);
            this.GroupBox5.Controls.Add(this.btnAmpTemp);
            this.GroupBox5.Controls.Add(this.btnAmpParallelPoll);
            this.GroupBox5.Controls.Add(this.btnAmpSerialPoll);
            this.GroupBox5.Controls.Add(this.btnAmpInterlock);
            this.GroupBox5.Controls.Add(this.btnAmpFault);
            this.GroupBox5.Controls.Add(this.btnAmpReflected);
            this.GroupBox5.Controls.Add(this.btnAmpPower);
            this.GroupBox5.Controls.Add(this.btnAmpMute);
            this.GroupBox5.Controls.Add(this.btnAmpUnmute);
            this.GroupBox5.Controls.Add(this.btnAmpRuntime);
            this.GroupBox5.Controls.Add(this.btnAmpUptime);
            this.GroupBox5.Controls.Add(this.btnAmpIdentify);
            this.GroupBox5.Location = new System.Drawing.Point(6, 6);
            this.GroupBox5.Margin = new System.Windows.Forms.Padding(0);
            this.GroupBox5.Name = "GroupBox5";
            this.GroupBox5.Size = new System.Drawing.Size(367, 284);
            this.GroupBox5.Text = "Commands";
            this.GroupBox5.Controls.Add(this.btnHelp);
            this.GroupBox5.Controls.Add(this.btnHelpList);
            this.GroupBox5.Controls.Add(this.btnHelpInternal);
            this.GroupBox5.Controls.Add(this.cbxAmpGpibMode);
            //
            // btnAmpGsiCurrent
            //
            this.btnAmpGsiCurrent.Location = new System.Drawing.Point(283, 19);
            this.btnAmpGsiCurrent.Name = "btnAmpGsiCurrent";
            this.btnAmpGsiCurrent.Size = new System.Drawing.Size(75, 23);
            this.btnAmpGsiCurrent.Text = "Current?";
            //
            // btnAmpGsiStatus
            //
            this.btnAmpGsiStatus.Location = new System.Drawing.Point(283, 75);
            this.btnAmpGsiStatus.Name = "btnAmpGsiStatus";
            this.btnAmpGsiStatus.Size = new System.Drawing.Size(75, 23);
            this.btnAmpGsiStatus.Text = "Status?";
            //
            // btnAmpGsiFTrip
            //
            this.btnAmpGsiFTrip.Location = new System.Drawing.Point(203, 75);
            this.btnAmpGsiFTrip.Name = "btnAmpGsiFTrip";
            this.btnAmpGsiFTrip.Size = new System.Drawing.Size(75, 23);
            this.btnAmpGsiFTrip.Text = "F_Trip?";
            //
            // btnAmpGsiFLoc
            //
            this.btnAmpGsiFLoc.Location = new System.Drawing.Point(122, 75);
            this.btnAmpGsiFLoc.Name = "btnAmpGsiFLoc";
            this.btnAmpGsiFLoc.Size = new System.Drawing.Size(75, 23);
            this.btnAmpGsiFLoc.Text = "F_Loc?";
            //
            // btnAmpType
            //
            this.btnAmpType.Location = new System.Drawing.Point(6, 48);
            this.btnAmpType.Name = "btnAmpType";
            this.btnAmpType.Size = new System.Drawing.Size(75, 23);
            this.btnAmpType.Text = "Type?";
            //
            // cbxAmpStartupState
            //
            this.cbxAmpStartupState.AutoSize = true;
            this.cbxAmpStartupState.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbxAmpStartupState.Location = new System.Drawing.Point(102, 199);
            this.cbxAmpStartupState.Name = "cbxAmpStartupState";
            this.cbxAmpStartupState.Size = new System.Drawing.Size(84, 17);
            this.cbxAmpStartupState.Text = "Start at boot";
            //
            // btnAmpStartupStateGet
            //
            this.btnAmpStartupStateGet.Location = new System.Drawing.Point(284, 195);
            this.btnAmpStartupStateGet.Name = "btnAmpStartupStateGet";
            this.btnAmpStartupStateGet.Size = new System.Drawing.Size(75, 23);
            this.btnAmpStartupStateGet.Text = "Check";
            //
            // btnAmpStandby2
            //
            this.btnAmpStandby2.Location = new System.Drawing.Point(6, 193);
            this.btnAmpStandby2.Name = "btnAmpStandby2";
            this.btnAmpStandby2.Size = new System.Drawing.Size(75, 23);
            this.btnAmpStandby2.Text = "Standby";
            //
            // tbxAmpManualCustom
            //
            this.tbxAmpManualCustom.Location = new System.Drawing.Point(6, 248);
            this.tbxAmpManualCustom.Margin = new System.Windows.Forms.Padding(0);
            this.tbxAmpManualCustom.Name = "tbxAmpManualCustom";
            this.tbxAmpManualCustom.Size = new System.Drawing.Size(262, 20);
            //
            // btnAmpManualCustom
            //
            this.btnAmpManualCustom.Location = new System.Drawing.Point(274, 245);
            this.btnAmpManualCustom.Margin = new System.Windows.Forms.Padding(0);
            this.btnAmpManualCustom.Name = "btnAmpManualCustom";
            this.btnAmpManualCustom.Size = new System.Drawing.Size(86, 23);
            this.btnAmpManualCustom.Text = "Send Custom";
            //
            // btnAmpLockedGet
            //
            this.btnAmpLockedGet.Location = new System.Drawing.Point(284, 164);
            this.btnAmpLockedGet.Name = "btnAmpLockedGet";
            this.btnAmpLockedGet.Size = new System.Drawing.Size(75, 23);
            this.btnAmpLockedGet.Text = "Locked?";
            //
            // btnAmpUnlock
            //
            this.btnAmpUnlock.Location = new System.Drawing.Point(204, 164);
            this.btnAmpUnlock.Name = "btnAmpUnlock";
            this.btnAmpUnlock.Size = new System.Drawing.Size(75, 23);
            this.btnAmpUnlock.Text = "Unlock";
            //
            // btnAmpLock
            //
            this.btnAmpLock.Location = new System.Drawing.Point(123, 164);
            this.btnAmpLock.Name = "btnAmpLock";
            this.btnAmpLock.Size = new System.Drawing.Size(75, 23);
            this.btnAmpLock.Text = "Lock";
            //
            // cbxAmpWaitSRQ
            //
            this.cbxAmpWaitSRQ.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.cbxAmpWaitSRQ.AutoSize = true;
            this.cbxAmpWaitSRQ.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbxAmpWaitSRQ.Location = new System.Drawing.Point(190, 199);
            this.cbxAmpWaitSRQ.Name = "cbxAmpWaitSRQ";
            this.cbxAmpWaitSRQ.Size = new System.Drawing.Size(74, 17);
            this.cbxAmpWaitSRQ.Text = "Wait SRQ";
            this.cbxAmpWaitSRQ.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // btnAmpOper
            //
            this.btnAmpOper.Location = new System.Drawing.Point(283, 48);
            this.btnAmpOper.Name = "btnAmpOper";
            this.btnAmpOper.Size = new System.Drawing.Size(75, 23);
            this.btnAmpOper.Text = "Operate?";
            //
            // btnAmpSupplyC
            //
            this.btnAmpSupplyC.Location = new System.Drawing.Point(283, 135);
            this.btnAmpSupplyC.Name = "btnAmpSupplyC";
            this.btnAmpSupplyC.Size = new System.Drawing.Size(75, 23);
            this.btnAmpSupplyC.Text = "Supply C?";
            //
            // btnAmpSupplyB
            //
            this.btnAmpSupplyB.Location = new System.Drawing.Point(204, 135);
            this.btnAmpSupplyB.Name = "btnAmpSupplyB";
            this.btnAmpSupplyB.Size = new System.Drawing.Size(75, 23);
            this.btnAmpSupplyB.Text = "Supply B?";
            //
            // btnAmpSupplyA
            //
            this.btnAmpSupplyA.Location = new System.Drawing.Point(122, 135);
            this.btnAmpSupplyA.Name = "btnAmpSupplyA";
            this.btnAmpSupplyA.Size = new System.Drawing.Size(75, 23);
            this.btnAmpSupplyA.Text = "Supply A?";
            //
            // btnAmpTemp
            //
            this.btnAmpTemp.Location = new System.Drawing.Point(283, 106);
            this.btnAmpTemp.Name = "btnAmpTemp";
            this.btnAmpTemp.Size = new System.Drawing.Size(75, 23);
            this.btnAmpTemp.Text = "Temperature?";
            //
            // btnAmpParallelPoll
            //
            this.btnAmpParallelPoll.Location = new System.Drawing.Point(6, 104);
            this.btnAmpParallelPoll.Name = "btnAmpParallelPoll";
            this.btnAmpParallelPoll.Size = new System.Drawing.Size(75, 23);
            this.btnAmpParallelPoll.Text = "Parallel Poll";
            //
            // btnAmpSerialPoll
            //
            this.btnAmpSerialPoll.Location = new System.Drawing.Point(6, 75);
            this.btnAmpSerialPoll.Name = "btnAmpSerialPoll";
            this.btnAmpSerialPoll.Size = new System.Drawing.Size(75, 23);
            this.btnAmpSerialPoll.Text = "Serial Poll";
            //
            // btnAmpInterlock
            //
            this.btnAmpInterlock.Location = new System.Drawing.Point(204, 48);
            this.btnAmpInterlock.Name = "btnAmpInterlock";
            this.btnAmpInterlock.Size = new System.Drawing.Size(75, 23);
            this.btnAmpInterlock.Text = "Interlock?";
            //
            // btnAmpFault
            //
            this.btnAmpFault.Location = new System.Drawing.Point(122, 48);
            this.btnAmpFault.Name = "btnAmpFault";
            this.btnAmpFault.Size = new System.Drawing.Size(75, 23);
            this.btnAmpFault.Text = "Fault?";
            //
            // btnAmpReflected
            //
            this.btnAmpReflected.Location = new System.Drawing.Point(204, 19);
            this.btnAmpReflected.Name = "btnAmpReflected";
            this.btnAmpReflected.Size = new System.Drawing.Size(75, 23);
            this.btnAmpReflected.Text = "Reflected?";
            //
            // btnAmpPower
            //
            this.btnAmpPower.Location = new System.Drawing.Point(123, 19);
            this.btnAmpPower.Name = "btnAmpPower";
            this.btnAmpPower.Size = new System.Drawing.Size(75, 23);
            this.btnAmpPower.Text = "Power?";
            //
            // btnAmpMute
            //
            this.btnAmpMute.Location = new System.Drawing.Point(6, 164);
            this.btnAmpMute.Name = "btnAmpMute";
            this.btnAmpMute.Size = new System.Drawing.Size(75, 23);
            this.btnAmpMute.Text = "Mute";
            //
            // btnAmpUnmute
            //
            this.btnAmpUnmute.Location = new System.Drawing.Point(6, 135);
            this.btnAmpUnmute.Name = "btnAmpUnmute";
            this.btnAmpUnmute.Size = new System.Drawing.Size(75, 23);
            this.btnAmpUnmute.Text = "UnMute";
            //
            // btnAmpRuntime
            //
            this.btnAmpRuntime.Location = new System.Drawing.Point(203, 106);
            this.btnAmpRuntime.Name = "btnAmpRuntime";
            this.btnAmpRuntime.Size = new System.Drawing.Size(75, 23);
            this.btnAmpRuntime.Text = "RunTime?";
            //
            // btnAmpUptime
            //
            this.btnAmpUptime.Location = new System.Drawing.Point(123, 106);
            this.btnAmpUptime.Name = "btnAmpUptime";
            this.btnAmpUptime.Size = new System.Drawing.Size(75, 23);
            this.btnAmpUptime.Text = "UpTime?";
            //
            // btnAmpIdentify
            //
            this.btnAmpIdentify.Location = new System.Drawing.Point(6, 19);
            this.btnAmpIdentify.Name = "btnAmpIdentify";
            this.btnAmpIdentify.Size = new System.Drawing.Size(75, 23);
            this.btnAmpIdentify.Text = "IDeNtify?";
            //
            // GroupBox6
            //
            this.GroupBox6.Controls.Add(this.tbxAmpResponse);
            this.GroupBox6.Location = new System.Drawing.Point(5, 277);
            this.GroupBox6.Name = "GroupBox6";
            this.GroupBox6.Size = new System.Drawing.Size(368, 50);
            this.GroupBox6.Text = "Response";
            //
            // tbxAmpResponse
            //
            this.tbxAmpResponse.Font = new System.Drawing.Font("Courier New", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbxAmpResponse.Location = new System.Drawing.Point(7, 19);
            this.tbxAmpResponse.Name = "tbxAmpResponse";
            this.tbxAmpResponse.Size = new System.Drawing.Size(354, 22);
            //
            // tabAmpInternal
            //
            this.tabAmpInternal.Controls.Add(this.GroupBox7);
            this.tabAmpInternal.Controls.Add(this.gbxInternal);
            this.tabAmpInternal.Location = new System.Drawing.Point(4, 22);
            this.tabAmpInternal.Name = "tabAmpInternal";
            this.tabAmpInternal.Size = new System.Drawing.Size(382, 333);
            this.tabAmpInternal.Text = "Internal";
            //
            // GroupBox7
            //
            this.GroupBox7.Controls.Add(this.tbxAmpInternalResponse);
            this.GroupBox7.Location = new System.Drawing.Point(6, 277);
            this.GroupBox7.Name = "GroupBox7";
            this.GroupBox7.Size = new System.Drawing.Size(368, 50);
            this.GroupBox7.Text = "Response";
            //
            // tbxAmpInternalResponse
            //
            this.tbxAmpInternalResponse.Location = new System.Drawing.Point(6, 19);
            this.tbxAmpInternalResponse.Name = "tbxAmpInternalResponse";
            this.tbxAmpInternalResponse.Size = new System.Drawing.Size(355, 20);
            //
            // gbxInternal
            //
            this.gbxInternal.Controls.Add(this.txtAmpSerialNumberText);
            this.gbxInternal.Controls.Add(this.btnAmpSetSNText);
            this.gbxInternal.Controls.Add(this.btnAmpClearTemp);
            this.gbxInternal.Controls.Add(this.btnAmpDemoCheck);
            this.gbxInternal.Controls.Add(this.btnAmpDemoOn);
            this.gbxInternal.Controls.Add(this.btnAmpDemoOff);
            this.gbxInternal.Controls.Add(this.tbxAmpSetModel);
            this.gbxInternal.Controls.Add(this.tbxAmpSetMnuf);
            this.gbxInternal.Controls.Add(this.btnAmpSetModel);
            this.gbxInternal.Controls.Add(this.btnAmpSetManuf);
            this.gbxInternal.Controls.Add(this.nudAmpSerialNumber);
            this.gbxInternal.Controls.Add(this.btnAmpClearTime);
            this.gbxInternal.Controls.Add(this.btnAmpSetSN);
            this.gbxInternal.Location = new System.Drawing.Point(6, 6);
            this.gbxInternal.Name = "gbxInternal";
            this.gbxInternal.Size = new System.Drawing.Size(365, 265);
            this.gbxInternal.Text = "Internal Commands";
            this.gbxInternal.Controls.Add(this.btnAmpClearAll);
            //
            // txtAmpSerialNumberText
            //
            this.txtAmpSerialNumberText.Location = new System.Drawing.Point(115, 108);
            this.txtAmpSerialNumberText.Name = "txtAmpSerialNumberText";
            this.txtAmpSerialNumberText.Size = new System.Drawing.Size(151, 20);
            this.txtAmpSerialNumberText.Text = "100001";
            //
            // btnAmpSetSNText
            //
            this.btnAmpSetSNText.Location = new System.Drawing.Point(7, 106);
            this.btnAmpSetSNText.Name = "btnAmpSetSNText";
            this.btnAmpSetSNText.Size = new System.Drawing.Size(102, 23);
            this.btnAmpSetSNText.Text = "Set Serial Text";
            //
            // btnAmpClearTemp
            //
            this.btnAmpClearTemp.Location = new System.Drawing.Point(6, 48);
            this.btnAmpClearTemp.Name = "btnAmpClearTemp";
            this.btnAmpClearTemp.Size = new System.Drawing.Size(158, 23);
            this.btnAmpClearTemp.Text = "Clear Maximum Temperatures";
            //
            // btnAmpDemoCheck
            //
            this.btnAmpDemoCheck.Location = new System.Drawing.Point(188, 192);
            this.btnAmpDemoCheck.Name = "btnAmpDemoCheck";
            this.btnAmpDemoCheck.Size = new System.Drawing.Size(77, 23);
            this.btnAmpDemoCheck.Text = "Check Demo";
            //
            // btnAmpDemoOn
            //
            this.btnAmpDemoOn.Location = new System.Drawing.Point(77, 193);
            this.btnAmpDemoOn.Name = "btnAmpDemoOn";
            this.btnAmpDemoOn.Size = new System.Drawing.Size(65, 23);
            this.btnAmpDemoOn.Text = "Demo On";
            //
            // btnAmpDemoOff
            //
            this.btnAmpDemoOff.Location = new System.Drawing.Point(6, 193);
            this.btnAmpDemoOff.Name = "btnAmpDemoOff";
            this.btnAmpDemoOff.Size = new System.Drawing.Size(65, 23);
            this.btnAmpDemoOff.Text = "Demo Off";
            //
            // tbxAmpSetModel
            //
            this.tbxAmpSetModel.Location = new System.Drawing.Point(114, 166);
            this.tbxAmpSetModel.Name = "tbxAmpSetModel";
            this.tbxAmpSetModel.Size = new System.Drawing.Size(151, 20);
            this.tbxAmpSetModel.Text = "VBA500-250";
            //
            // tbxAmpSetMnuf
            //
            this.tbxAmpSetMnuf.Location = new System.Drawing.Point(115, 137);
            this.tbxAmpSetMnuf.Name = "tbxAmpSetMnuf";
            this.tbxAmpSetMnuf.Size = new System.Drawing.Size(151, 20);
            this.tbxAmpSetMnuf.Text = "SYDELIN";
            //
            // btnAmpSetModel
            //
            this.btnAmpSetModel.Location = new System.Drawing.Point(6, 164);
            this.btnAmpSetModel.Name = "btnAmpSetModel";
            this.btnAmpSetModel.Size = new System.Drawing.Size(103, 23);
            this.btnAmpSetModel.Text = "Set Model";
            //
            // btnAmpSetManuf
            //
            this.btnAmpSetManuf.Location = new System.Drawing.Point(6, 135);
            this.btnAmpSetManuf.Name = "btnAmpSetManuf";
            this.btnAmpSetManuf.Size = new System.Drawing.Size(103, 23);
            this.btnAmpSetManuf.Text = "Set Manufacturer";
            //
            // nudAmpSerialNumber
            //
            this.nudAmpSerialNumber.Location = new System.Drawing.Point(114, 77);
            this.nudAmpSerialNumber.Maximum = new decimal(new int[] {199999, 0, 0, 0});
            this.nudAmpSerialNumber.Minimum = new decimal(new int[] {40000, 0, 0, 0});
            this.nudAmpSerialNumber.Name = "nudAmpSerialNumber";
            this.nudAmpSerialNumber.Size = new System.Drawing.Size(151, 20);
            this.nudAmpSerialNumber.Value = new decimal(new int[] {100001, 0, 0, 0});
            //
            // btnAmpClearTime
            //
            this.btnAmpClearTime.Location = new System.Drawing.Point(6, 19);
            this.btnAmpClearTime.Name = "btnAmpClearTime";
            this.btnAmpClearTime.Size = new System.Drawing.Size(123, 23);
            this.btnAmpClearTime.Text = "Clear Cumulative Time";
            //
            // btnAmpSetSN
            //
            this.btnAmpSetSN.Location = new System.Drawing.Point(6, 77);
            this.btnAmpSetSN.Name = "btnAmpSetSN";
            this.btnAmpSetSN.Size = new System.Drawing.Size(102, 23);
            this.btnAmpSetSN.Text = "Set Serial Number";
            //
            // tabAmpCalibrate
            //
            this.tabAmpCalibrate.Controls.Add(this.GroupBox9);
            this.tabAmpCalibrate.Controls.Add(this.GroupBox8);
            this.tabAmpCalibrate.Location = new System.Drawing.Point(4, 22);
            this.tabAmpCalibrate.Name = "tabAmpCalibrate";
            this.tabAmpCalibrate.Padding = new System.Windows.Forms.Padding(3);
            this.tabAmpCalibrate.Size = new System.Drawing.Size(382, 333);
            this.tabAmpCalibrate.Text = "Calibrate";
            //
            // GroupBox9
            //
            this.GroupBox9.Controls.Add(this.tbxAmpCalibrateResponse);
            this.GroupBox9.Location = new System.Drawing.Point(6, 277);
            this.GroupBox9.Name = "GroupBox9";
            this.GroupBox9.Size = new System.Drawing.Size(368, 50);
            this.GroupBox9.Text = "Response";
            //
            // tbxAmpCalibrateResponse
            //
            this.tbxAmpCalibrateResponse.Location = new System.Drawing.Point(7, 19);
            this.tbxAmpCalibrateResponse.Name = "tbxAmpCalibrateResponse";
            this.tbxAmpCalibrateResponse.Size = new System.Drawing.Size(354, 20);
            //
            // GroupBox8
            //
            this.GroupBox8.Controls.Add(this.lblAmpCal4);
            this.GroupBox8.Controls.Add(this.lblAmpCal2);
            this.GroupBox8.Controls.Add(this.lblAmpCal6_2);
            this.GroupBox8.Controls.Add(this.nudAmpTempLimit);
            this.GroupBox8.Controls.Add(this.lblAmpCal6);
            this.GroupBox8.Controls.Add(this.lblAmpCal5_2);
            this.GroupBox8.Controls.Add(this.lblAmpCal7_2);
            this.GroupBox8.Controls.Add(this.nudAmpOutputLimit);
            this.GroupBox8.Controls.Add(this.lblAmpCal5);
            this.GroupBox8.Controls.Add(this.nudAmpCooltime);
            this.GroupBox8.Controls.Add(this.nudAmpScaleFwd);
            this.GroupBox8.Controls.Add(this.nudAmpScaleRef);
            this.GroupBox8.Controls.Add(this.lblAmpCal7);
            this.GroupBox8.Controls.Add(this.lblAmpCal3);
            this.GroupBox8.Controls.Add(this.lblAmpCal1);
            this.GroupBox8.Location = new System.Drawing.Point(6, 6);
            this.GroupBox8.Name = "GroupBox8";
            this.GroupBox8.Size = new System.Drawing.Size(368, 265);
            this.GroupBox8.Text = "Calibration";
            this.GroupBox8.Controls.Add(this.btnAmpCalRead);
            this.GroupBox8.Controls.Add(this.btnAmpCalApply);
            this.GroupBox8.Controls.Add(this.nudAmpScaleFwd2);
            this.GroupBox8.Controls.Add(this.nudAmpScaleRef2);
            this.GroupBox8.Controls.Add(this.nudAmpFanTemp);
            this.GroupBox8.Controls.Add(this.label1);
            this.GroupBox8.Controls.Add(this.label2);
            //
            // lblAmpCal4
            //
            this.lblAmpCal4.AutoSize = true;
            this.lblAmpCal4.Location = new System.Drawing.Point(6, 111);
            this.lblAmpCal4.Name = "lblAmpCal4";
            this.lblAmpCal4.Size = new System.Drawing.Size(31, 13);
            this.lblAmpCal4.Text = "Cal 4";
            //
            // lblAmpCal2
            //
            this.lblAmpCal2.AutoSize = true;
            this.lblAmpCal2.Location = new System.Drawing.Point(6, 53);
            this.lblAmpCal2.Name = "lblAmpCal2";
            this.lblAmpCal2.Size = new System.Drawing.Size(31, 13);
            this.lblAmpCal2.Text = "Cal 2";
            //
            // lblAmpCal6_2
            //
            this.lblAmpCal6_2.AutoSize = true;
            this.lblAmpCal6_2.Location = new System.Drawing.Point(287, 171);
            this.lblAmpCal6_2.Name = "lblAmpCal6_2";
            this.lblAmpCal6_2.Size = new System.Drawing.Size(81, 13);
            this.lblAmpCal6_2.Text = "degrees Celsius";
            //
            // nudAmpTempLimit
            //
            this.nudAmpTempLimit.Increment = new decimal(new int[] {10, 0, 0, 0});
            this.nudAmpTempLimit.Location = new System.Drawing.Point(147, 168);
            this.nudAmpTempLimit.Maximum = new decimal(new int[] {200, 0, 0, 0});
            this.nudAmpTempLimit.Minimum = new decimal(new int[] {10, 0, 0, 0});
            this.nudAmpTempLimit.Name = "nudAmpTempLimit";
            this.nudAmpTempLimit.Size = new System.Drawing.Size(81, 20);
            this.nudAmpTempLimit.Value = new decimal(new int[] {100, 0, 0, 0});
            //
            // lblAmpCal6
            //
            this.lblAmpCal6.AutoSize = true;
            this.lblAmpCal6.Location = new System.Drawing.Point(6, 170);
            this.lblAmpCal6.Name = "lblAmpCal6";
            this.lblAmpCal6.Size = new System.Drawing.Size(87, 13);
            this.lblAmpCal6.Text = "Temperature limit";
            //
            // lblAmpCal5_2
            //
            this.lblAmpCal5_2.AutoSize = true;
            this.lblAmpCal5_2.Location = new System.Drawing.Point(287, 142);
            this.lblAmpCal5_2.Name = "lblAmpCal5_2";
            this.lblAmpCal5_2.Size = new System.Drawing.Size(76, 13);
            this.lblAmpCal5_2.Text = "% total fwd+ref";
            //
            // lblAmpCal7_2
            //
            this.lblAmpCal7_2.AutoSize = true;
            this.lblAmpCal7_2.Location = new System.Drawing.Point(286, 199);
            this.lblAmpCal7_2.Name = "lblAmpCal7_2";
            this.lblAmpCal7_2.Size = new System.Drawing.Size(48, 13);
            this.lblAmpCal7_2.Text = "x 100mS";
            //
            // nudAmpOutputLimit
            //
            this.nudAmpOutputLimit.Increment = new decimal(new int[] {10, 0, 0, 0});
            this.nudAmpOutputLimit.Location = new System.Drawing.Point(147, 139);
            this.nudAmpOutputLimit.Maximum = new decimal(new int[] {400, 0, 0, 0});
            this.nudAmpOutputLimit.Minimum = new decimal(new int[] {10, 0, 0, 0});
            this.nudAmpOutputLimit.Name = "nudAmpOutputLimit";
            this.nudAmpOutputLimit.Size = new System.Drawing.Size(81, 20);
            this.nudAmpOutputLimit.Value = new decimal(new int[] {100, 0, 0, 0});
            //
            // lblAmpCal5
            //
            this.lblAmpCal5.AutoSize = true;
            this.lblAmpCal5.Location = new System.Drawing.Point(6, 141);
            this.lblAmpCal5.Name = "lblAmpCal5";
            this.lblAmpCal5.Size = new System.Drawing.Size(59, 13);
            this.lblAmpCal5.Text = "Output limit";
            //
            // nudAmpCooltime
            //
            this.nudAmpCooltime.Increment = new decimal(new int[] {10, 0, 0, 0});
            this.nudAmpCooltime.Location = new System.Drawing.Point(147, 197);
            this.nudAmpCooltime.Maximum = new decimal(new int[] {36000, 0, 0, 0});
            this.nudAmpCooltime.Name = "nudAmpCooltime";
            this.nudAmpCooltime.Size = new System.Drawing.Size(81, 20);
            this.nudAmpCooltime.Value = new decimal(new int[] {100, 0, 0, 0});
            //
            // nudAmpScaleFwd
            //
            this.nudAmpScaleFwd.DecimalPlaces = 2;
            this.nudAmpScaleFwd.Increment = new decimal(new int[] {1, 0, 0, 131072});
            this.nudAmpScaleFwd.Location = new System.Drawing.Point(147, 19);
            this.nudAmpScaleFwd.Maximum = new decimal(new int[] {10, 0, 0, 0});
            this.nudAmpScaleFwd.Minimum = new decimal(new int[] {1, 0, 0, 65536});
            this.nudAmpScaleFwd.Name = "nudAmpScaleFwd";
            this.nudAmpScaleFwd.Size = new System.Drawing.Size(81, 20);
            this.nudAmpScaleFwd.Value = new decimal(new int[] {2, 0, 0, 0});
            //
            // nudAmpScaleRef
            //
            this.nudAmpScaleRef.DecimalPlaces = 2;
            this.nudAmpScaleRef.Increment = new decimal(new int[] {1, 0, 0, 131072});
            this.nudAmpScaleRef.Location = new System.Drawing.Point(148, 77);
            this.nudAmpScaleRef.Maximum = new decimal(new int[] {10, 0, 0, 0});
            this.nudAmpScaleRef.Minimum = new decimal(new int[] {1, 0, 0, 65536});
            this.nudAmpScaleRef.Name = "nudAmpScaleRef";
            this.nudAmpScaleRef.Size = new System.Drawing.Size(80, 20);
            this.nudAmpScaleRef.Value = new decimal(new int[] {2, 0, 0, 0});
            //
            // lblAmpCal7
            //
            this.lblAmpCal7.AutoSize = true;
            this.lblAmpCal7.Location = new System.Drawing.Point(6, 199);
            this.lblAmpCal7.Name = "lblAmpCal7";
            this.lblAmpCal7.Size = new System.Drawing.Size(79, 13);
            this.lblAmpCal7.Text = "Cool down time";
            //
            // lblAmpCal3
            //
            this.lblAmpCal3.AutoSize = true;
            this.lblAmpCal3.Location = new System.Drawing.Point(6, 82);
            this.lblAmpCal3.Name = "lblAmpCal3";
            this.lblAmpCal3.Size = new System.Drawing.Size(31, 13);
            this.lblAmpCal3.Text = "Cal 3";
            //
            // lblAmpCal1
            //
            this.lblAmpCal1.AutoSize = true;
            this.lblAmpCal1.Location = new System.Drawing.Point(6, 24);
            this.lblAmpCal1.Name = "lblAmpCal1";
            this.lblAmpCal1.Size = new System.Drawing.Size(31, 13);
            this.lblAmpCal1.Text = "Cal 1";
            //
            // tabAmpAuto
            //
            this.tabAmpAuto.Controls.Add(this.tbxAmpCustomAuto);
            this.tabAmpAuto.Controls.Add(this.tbxAmpCustomAutoQuery);
            this.tabAmpAuto.Controls.Add(this.pbxAmpStatusPicture);
            this.tabAmpAuto.Controls.Add(this.cbxAmpAutoErrorBehaviour);
            this.tabAmpAuto.Controls.Add(this.cbxAmpLocked);
            this.tabAmpAuto.Controls.Add(this.btnAmpStandby);
            this.tabAmpAuto.Controls.Add(this.tbxAmpTemperature);
            this.tabAmpAuto.Controls.Add(this.Label38);
            this.tabAmpAuto.Controls.Add(this.cbxAmpOperate);
            this.tabAmpAuto.Controls.Add(this.cbxAmpInterlock);
            this.tabAmpAuto.Controls.Add(this.cbxAmpFault);
            this.tabAmpAuto.Controls.Add(this.lblAmpSerPoll);
            this.tabAmpAuto.Controls.Add(this.tbxAmpSerPoll);
            this.tabAmpAuto.Controls.Add(this.Label43);
            this.tabAmpAuto.Controls.Add(this.Label44);
            this.tabAmpAuto.Controls.Add(this.nudAmpUpdateTime);
            this.tabAmpAuto.Controls.Add(this.tbxAmpReflected);
            this.tabAmpAuto.Controls.Add(this.lblAmpReflected);
            this.tabAmpAuto.Controls.Add(this.tbxAmpPower);
            this.tabAmpAuto.Controls.Add(this.lblAmpPower);
            this.tabAmpAuto.Controls.Add(this.tbxAmpRuntime);
            this.tabAmpAuto.Controls.Add(this.Label47);
            this.tabAmpAuto.Controls.Add(this.tbxAmpUptime);
            this.tabAmpAuto.Controls.Add(this.Label48);
            this.tabAmpAuto.Controls.Add(this.Label49);
            this.tabAmpAuto.Controls.Add(this.tbxAmpIdentify);
            this.tabAmpAuto.Location = new System.Drawing.Point(4, 22);
            this.tabAmpAuto.Name = "tabAmpAuto";
            this.tabAmpAuto.Padding = new System.Windows.Forms.Padding(3);
            this.tabAmpAuto.Size = new System.Drawing.Size(382, 333);
            this.tabAmpAuto.Text = "Auto";
            this.tabAmpAuto.Controls.Add(this.Label35);
            this.tabAmpAuto.Controls.Add(this.tbxAmpErrorCount);
            //
            // tbxAmpCustomAuto
            //
            this.tbxAmpCustomAuto.Location = new System.Drawing.Point(153, 162);
            this.tbxAmpCustomAuto.Name = "tbxAmpCustomAuto";
            this.tbxAmpCustomAuto.Size = new System.Drawing.Size(216, 20);
            //
            // tbxAmpCustomAutoQuery
            //
            this.tbxAmpCustomAutoQuery.Location = new System.Drawing.Point(18, 162);
            this.tbxAmpCustomAutoQuery.Name = "tbxAmpCustomAutoQuery";
            this.tbxAmpCustomAutoQuery.Size = new System.Drawing.Size(129, 20);
            //
            // pbxAmpStatusPicture
            //
            this.pbxAmpStatusPicture.Location = new System.Drawing.Point(18, 189);
            this.pbxAmpStatusPicture.Name = "pbxAmpStatusPicture";
            this.pbxAmpStatusPicture.Size = new System.Drawing.Size(353, 86);
            //
            // cbxAmpAutoErrorBehaviour
            //
            this.cbxAmpAutoErrorBehaviour.AutoSize = true;
            this.cbxAmpAutoErrorBehaviour.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbxAmpAutoErrorBehaviour.Location = new System.Drawing.Point(277, 309);
            this.cbxAmpAutoErrorBehaviour.Name = "cbxAmpAutoErrorBehaviour";
            this.cbxAmpAutoErrorBehaviour.Size = new System.Drawing.Size(92, 17);
            this.cbxAmpAutoErrorBehaviour.Text = "Stop on errors";
            //
            // cbxAmpLocked
            //
            this.cbxAmpLocked.AutoSize = true;
            this.cbxAmpLocked.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbxAmpLocked.Location = new System.Drawing.Point(307, 138);
            this.cbxAmpLocked.Name = "cbxAmpLocked";
            this.cbxAmpLocked.Size = new System.Drawing.Size(62, 17);
            this.cbxAmpLocked.Text = "Locked";
            this.cbxAmpLocked.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // btnAmpStandby
            //
            this.btnAmpStandby.Location = new System.Drawing.Point(294, 107);
            this.btnAmpStandby.Name = "btnAmpStandby";
            this.btnAmpStandby.Size = new System.Drawing.Size(75, 23);
            this.btnAmpStandby.Text = "Standby";
            //
            // tbxAmpTemperature
            //
            this.tbxAmpTemperature.Location = new System.Drawing.Point(84, 136);
            this.tbxAmpTemperature.Name = "tbxAmpTemperature";
            this.tbxAmpTemperature.Size = new System.Drawing.Size(188, 20);
            //
            // Label38
            //
            this.Label38.AutoSize = true;
            this.Label38.Location = new System.Drawing.Point(11, 139);
            this.Label38.Name = "Label38";
            this.Label38.Size = new System.Drawing.Size(67, 13);
            this.Label38.Text = "Temperature";
            //
            // cbxAmpOperate
            //
            this.cbxAmpOperate.AutoSize = true;
            this.cbxAmpOperate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbxAmpOperate.Location = new System.Drawing.Point(305, 35);
            this.cbxAmpOperate.Name = "cbxAmpOperate";
            this.cbxAmpOperate.Size = new System.Drawing.Size(64, 17);
            this.cbxAmpOperate.Text = "Operate";
            this.cbxAmpOperate.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // cbxAmpInterlock
            //
            this.cbxAmpInterlock.AutoSize = true;
            this.cbxAmpInterlock.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbxAmpInterlock.Location = new System.Drawing.Point(302, 80);
            this.cbxAmpInterlock.Name = "cbxAmpInterlock";
            this.cbxAmpInterlock.Size = new System.Drawing.Size(67, 17);
            this.cbxAmpInterlock.Text = "Interlock";
            this.cbxAmpInterlock.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // cbxAmpFault
            //
            this.cbxAmpFault.AutoSize = true;
            this.cbxAmpFault.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cbxAmpFault.Location = new System.Drawing.Point(320, 57);
            this.cbxAmpFault.Name = "cbxAmpFault";
            this.cbxAmpFault.Size = new System.Drawing.Size(49, 17);
            this.cbxAmpFault.Text = "Fault";
            this.cbxAmpFault.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // lblAmpSerPoll
            //
            this.lblAmpSerPoll.AutoSize = true;
            this.lblAmpSerPoll.Location = new System.Drawing.Point(13, 284);
            this.lblAmpSerPoll.Name = "lblAmpSerPoll";
            this.lblAmpSerPoll.Size = new System.Drawing.Size(53, 13);
            this.lblAmpSerPoll.Text = "Serial Poll";
            //
            // tbxAmpSerPoll
            //
            this.tbxAmpSerPoll.Font = new System.Drawing.Font("Courier New", 9.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tbxAmpSerPoll.Location = new System.Drawing.Point(84, 281);
            this.tbxAmpSerPoll.Name = "tbxAmpSerPoll";
            this.tbxAmpSerPoll.Size = new System.Drawing.Size(285, 21);
            //
            // Label43
            //
            this.Label43.AutoSize = true;
            this.Label43.Location = new System.Drawing.Point(183, 310);
            this.Label43.Name = "Label43";
            this.Label43.Size = new System.Drawing.Size(63, 13);
            this.Label43.Text = "milliseconds";
            //
            // Label44
            //
            this.Label44.AutoSize = true;
            this.Label44.Location = new System.Drawing.Point(11, 310);
            this.Label44.Name = "Label44";
            this.Label44.Size = new System.Drawing.Size(68, 13);
            this.Label44.Text = "Update Rate";
            //
            // nudAmpUpdateTime
            //
            this.nudAmpUpdateTime.Increment = new decimal(new int[] {100, 0, 0, 0});
            this.nudAmpUpdateTime.Location = new System.Drawing.Point(84, 307);
            this.nudAmpUpdateTime.Maximum = new decimal(new int[] {10000, 0, 0, 0});
            this.nudAmpUpdateTime.Name = "nudAmpUpdateTime";
            this.nudAmpUpdateTime.Size = new System.Drawing.Size(93, 20);
            //
            // tbxAmpReflected
            //
            this.tbxAmpReflected.Location = new System.Drawing.Point(84, 58);
            this.tbxAmpReflected.Name = "tbxAmpReflected";
            this.tbxAmpReflected.Size = new System.Drawing.Size(188, 20);
            //
            // lblAmpReflected
            //
            this.lblAmpReflected.AutoSize = true;
            this.lblAmpReflected.Location = new System.Drawing.Point(11, 61);
            this.lblAmpReflected.Name = "lblAmpReflected";
            this.lblAmpReflected.Size = new System.Drawing.Size(53, 13);
            this.lblAmpReflected.Text = "Reflected";
            //
            // tbxAmpPower
            //
            this.tbxAmpPower.Location = new System.Drawing.Point(84, 32);
            this.tbxAmpPower.Name = "tbxAmpPower";
            this.tbxAmpPower.Size = new System.Drawing.Size(188, 20);
            //
            // lblAmpPower
            //
            this.lblAmpPower.AutoSize = true;
            this.lblAmpPower.Location = new System.Drawing.Point(11, 35);
            this.lblAmpPower.Name = "lblAmpPower";
            this.lblAmpPower.Size = new System.Drawing.Size(37, 13);
            this.lblAmpPower.Text = "Power";
            //
            // tbxAmpRuntime
            //
            this.tbxAmpRuntime.Location = new System.Drawing.Point(84, 110);
            this.tbxAmpRuntime.Name = "tbxAmpRuntime";
            this.tbxAmpRuntime.Size = new System.Drawing.Size(188, 20);
            //
            // Label47
            //
            this.Label47.AutoSize = true;
            this.Label47.Location = new System.Drawing.Point(11, 113);
            this.Label47.Name = "Label47";
            this.Label47.Size = new System.Drawing.Size(46, 13);
            this.Label47.Text = "Runtime";
            //
            // tbxAmpUptime
            //
            this.tbxAmpUptime.Location = new System.Drawing.Point(84, 84);
            this.tbxAmpUptime.Name = "tbxAmpUptime";
            this.tbxAmpUptime.Size = new System.Drawing.Size(188, 20);
            //
            // Label48
            //
            this.Label48.AutoSize = true;
            this.Label48.Location = new System.Drawing.Point(11, 87);
            this.Label48.Name = "Label48";
            this.Label48.Size = new System.Drawing.Size(40, 13);
            this.Label48.Text = "Uptime";
            //
            // Label49
            //
            this.Label49.AutoSize = true;
            this.Label49.Location = new System.Drawing.Point(11, 9);
            this.Label49.Name = "Label49";
            this.Label49.Size = new System.Drawing.Size(41, 13);
            this.Label49.Text = "Identify";
            //
            // tbxAmpIdentify
            //
            this.tbxAmpIdentify.Location = new System.Drawing.Point(84, 6);
            this.tbxAmpIdentify.Name = "tbxAmpIdentify";
            this.tbxAmpIdentify.Size = new System.Drawing.Size(285, 20);
            //
            // tabAmpDebug
            //
            this.tabAmpDebug.Controls.Add(this.tbxAmpList);
            this.tabAmpDebug.Controls.Add(this.btnAmpList);
            this.tabAmpDebug.Location = new System.Drawing.Point(4, 22);
            this.tabAmpDebug.Name = "tabAmpDebug";
            this.tabAmpDebug.Padding = new System.Windows.Forms.Padding(3);
            this.tabAmpDebug.Size = new System.Drawing.Size(382, 333);
            this.tabAmpDebug.Text = "Debug";
            //
            // tbxAmpList
            //
            this.tbxAmpList.Location = new System.Drawing.Point(10, 51);
            this.tbxAmpList.Multiline = true;
            this.tbxAmpList.Name = "tbxAmpList";
            this.tbxAmpList.Size = new System.Drawing.Size(352, 257);
            //
            // btnAmpList
            //
            this.btnAmpList.Location = new System.Drawing.Point(278, 22);
            this.btnAmpList.Name = "btnAmpList";
            this.btnAmpList.Size = new System.Drawing.Size(75, 23);
            this.btnAmpList.Text = "List Values";
            //
            // tabAmpUpdate
            //
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateVerify);
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateQuery);
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateProgram);
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateErase);
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateReset);
            this.tabAmpUpdate.Controls.Add(this.progbarAmpUpdate);
            this.tabAmpUpdate.Controls.Add(this.lbxAmpUpdateListbox);
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateStop);
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateOpenHexfile);
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdateStart);
            this.tabAmpUpdate.Location = new System.Drawing.Point(4, 22);
            this.tabAmpUpdate.Name = "tabAmpUpdate";
            this.tabAmpUpdate.Padding = new System.Windows.Forms.Padding(3);
            this.tabAmpUpdate.Size = new System.Drawing.Size(382, 333);
            this.tabAmpUpdate.Text = "Update";
            this.tabAmpUpdate.Controls.Add(this.btnAmpUpdate);
            //
            // btnAmpUpdateVerify
            //
            this.btnAmpUpdateVerify.Enabled = false;
            this.btnAmpUpdateVerify.Location = new System.Drawing.Point(10, 168);
            this.btnAmpUpdateVerify.Name = "btnAmpUpdateVerify";
            this.btnAmpUpdateVerify.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdateVerify.Text = "Verify";
            //
            // btnAmpUpdateQuery
            //
            this.btnAmpUpdateQuery.Enabled = false;
            this.btnAmpUpdateQuery.Location = new System.Drawing.Point(10, 35);
            this.btnAmpUpdateQuery.Name = "btnAmpUpdateQuery";
            this.btnAmpUpdateQuery.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdateQuery.Text = "Query";
            //
            // btnAmpUpdateProgram
            //
            this.btnAmpUpdateProgram.Enabled = false;
            this.btnAmpUpdateProgram.Location = new System.Drawing.Point(10, 122);
            this.btnAmpUpdateProgram.Name = "btnAmpUpdateProgram";
            this.btnAmpUpdateProgram.Size = new System.Drawing.Size(87, 40);
            this.btnAmpUpdateProgram.Text = "Program + Verify";
            //
            // btnAmpUpdateErase
            //
            this.btnAmpUpdateErase.Enabled = false;
            this.btnAmpUpdateErase.Location = new System.Drawing.Point(10, 93);
            this.btnAmpUpdateErase.Name = "btnAmpUpdateErase";
            this.btnAmpUpdateErase.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdateErase.Text = "Erase";
            //
            // btnAmpUpdateReset
            //
            this.btnAmpUpdateReset.Enabled = false;
            this.btnAmpUpdateReset.Location = new System.Drawing.Point(10, 273);
            this.btnAmpUpdateReset.Name = "btnAmpUpdateReset";
            this.btnAmpUpdateReset.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdateReset.Text = "Reset";
            //
            // progbarAmpUpdate
            //
            this.progbarAmpUpdate.Location = new System.Drawing.Point(103, 302);
            this.progbarAmpUpdate.Name = "progbarAmpUpdate";
            this.progbarAmpUpdate.Size = new System.Drawing.Size(268, 23);
            //
            // lbxAmpUpdateListbox
            //
            this.lbxAmpUpdateListbox.Location = new System.Drawing.Point(103, 6);
            this.lbxAmpUpdateListbox.Name = "lbxAmpUpdateListbox";
            this.lbxAmpUpdateListbox.Size = new System.Drawing.Size(268, 290);
            //
            // btnAmpUpdateStop
            //
            this.btnAmpUpdateStop.Enabled = false;
            this.btnAmpUpdateStop.Location = new System.Drawing.Point(10, 302);
            this.btnAmpUpdateStop.Name = "btnAmpUpdateStop";
            this.btnAmpUpdateStop.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdateStop.Text = "Stop Bootload";
            //
            // btnAmpUpdateOpenHexfile
            //
            this.btnAmpUpdateOpenHexfile.Enabled = false;
            this.btnAmpUpdateOpenHexfile.Location = new System.Drawing.Point(10, 64);
            this.btnAmpUpdateOpenHexfile.Name = "btnAmpUpdateOpenHexfile";
            this.btnAmpUpdateOpenHexfile.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdateOpenHexfile.Text = "Open Hexfile";
            //
            // btnAmpUpdateStart
            //
            this.btnAmpUpdateStart.Location = new System.Drawing.Point(10, 6);
            this.btnAmpUpdateStart.Name = "btnAmpUpdateStart";
            this.btnAmpUpdateStart.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdateStart.Text = "Start Bootload";
            //
            // tabAbout
            //
            this.tabAbout.Controls.Add(this.lblVersionLabel);
            this.tabAbout.Controls.Add(this.lblAboutVersion);
            this.tabAbout.Controls.Add(this.lblAboutCompanyLabel);
            this.tabAbout.Controls.Add(this.lblAboutCompany);
            this.tabAbout.Controls.Add(this.lblAboutProductLabel);
            this.tabAbout.Controls.Add(this.lblAboutProduct);
            this.tabAbout.Controls.Add(this.lblAboutDateLabel);
            this.tabAbout.Controls.Add(this.lblAboutDate);
            this.tabAbout.Location = new System.Drawing.Point(4, 22);
            this.tabAbout.Name = "tabAbout";
            this.tabAbout.Size = new System.Drawing.Size(382, 333);
            this.tabAbout.Text = "About";
            this.tabAbout.UseVisualStyleBackColor = true;
            this.lblVersionLabel.Location = new System.Drawing.Point(11, 20);
            this.lblVersionLabel.Size = new System.Drawing.Size(80, 13);
            this.lblVersionLabel.Text = "Version";
            this.lblAboutVersion.Location = new System.Drawing.Point(100, 20);
            this.lblAboutVersion.Size = new System.Drawing.Size(270, 13);
            this.lblAboutCompanyLabel.Location = new System.Drawing.Point(11, 45);
            this.lblAboutCompanyLabel.Size = new System.Drawing.Size(80, 13);
            this.lblAboutCompanyLabel.Text = "Company";
            this.lblAboutCompany.Location = new System.Drawing.Point(100, 45);
            this.lblAboutCompany.Size = new System.Drawing.Size(270, 13);
            this.lblAboutProductLabel.Location = new System.Drawing.Point(11, 70);
            this.lblAboutProductLabel.Size = new System.Drawing.Size(80, 13);
            this.lblAboutProductLabel.Text = "Product";
            this.lblAboutProduct.Location = new System.Drawing.Point(100, 70);
            this.lblAboutProduct.Size = new System.Drawing.Size(270, 13);
            this.lblAboutDateLabel.Location = new System.Drawing.Point(11, 95);
            this.lblAboutDateLabel.Size = new System.Drawing.Size(80, 13);
            this.lblAboutDateLabel.Text = "Date";
            this.lblAboutDate.Location = new System.Drawing.Point(100, 95);
            this.lblAboutDate.Size = new System.Drawing.Size(270, 13);
            //
            // btnHelp, btnHelpList, btnHelpInternal, cbxAmpGpibMode
            //
            this.btnHelp.Location = new System.Drawing.Point(6, 222);
            this.btnHelp.Size = new System.Drawing.Size(75, 23);
            this.btnHelp.Text = "Help";
            this.btnHelpList.Location = new System.Drawing.Point(123, 222);
            this.btnHelpList.Size = new System.Drawing.Size(75, 23);
            this.btnHelpList.Text = "Commands";
            this.btnHelpInternal.Location = new System.Drawing.Point(204, 222);
            this.btnHelpInternal.Size = new System.Drawing.Size(75, 23);
            this.btnHelpInternal.Text = "Internal";
            this.cbxAmpGpibMode.Location = new System.Drawing.Point(284, 225);
            this.cbxAmpGpibMode.Size = new System.Drawing.Size(80, 17);
            this.cbxAmpGpibMode.Text = "GPIB mode";
            //
            // btnAmpClearAll
            //
            this.btnAmpClearAll.Location = new System.Drawing.Point(188, 48);
            this.btnAmpClearAll.Size = new System.Drawing.Size(77, 23);
            this.btnAmpClearAll.Text = "Clear All";
            //
            // Label35, tbxAmpErrorCount
            //
            this.Label35.Location = new System.Drawing.Point(11, 191);
            this.Label35.Size = new System.Drawing.Size(67, 13);
            this.Label35.Text = "Errors";
            this.tbxAmpErrorCount.Location = new System.Drawing.Point(84, 188);
            this.tbxAmpErrorCount.Size = new System.Drawing.Size(93, 20);
            //
            // btnAmpUpdate
            //
            this.btnAmpUpdate.Location = new System.Drawing.Point(10, 6);
            this.btnAmpUpdate.Size = new System.Drawing.Size(87, 23);
            this.btnAmpUpdate.Text = "Update";
            //
            // btnAmpCalRead, btnAmpCalApply, nudAmpScaleFwd2, nudAmpScaleRef2, nudAmpFanTemp, label1, label2
            //
            this.btnAmpCalRead.Location = new System.Drawing.Point(234, 19);
            this.btnAmpCalRead.Size = new System.Drawing.Size(60, 23);
            this.btnAmpCalRead.Text = "Read";
            this.btnAmpCalApply.Location = new System.Drawing.Point(234, 48);
            this.btnAmpCalApply.Size = new System.Drawing.Size(60, 23);
            this.btnAmpCalApply.Text = "Apply";
            this.nudAmpScaleFwd2.DecimalPlaces = 2;
            this.nudAmpScaleFwd2.Location = new System.Drawing.Point(147, 48);
            this.nudAmpScaleFwd2.Size = new System.Drawing.Size(81, 20);
            this.nudAmpScaleRef2.DecimalPlaces = 2;
            this.nudAmpScaleRef2.Location = new System.Drawing.Point(147, 106);
            this.nudAmpScaleRef2.Size = new System.Drawing.Size(81, 20);
            this.nudAmpFanTemp.Maximum = new decimal(new int[] {200, 0, 0, 0});
            this.nudAmpFanTemp.Location = new System.Drawing.Point(147, 226);
            this.nudAmpFanTemp.Size = new System.Drawing.Size(81, 20);
            this.label1.Location = new System.Drawing.Point(6, 228);
            this.label1.Size = new System.Drawing.Size(87, 13);
            this.label1.Text = "Fan temperature";
            this.label2.Location = new System.Drawing.Point(287, 228);
            this.label2.Size = new System.Drawing.Size(81, 13);
            this.label2.Text = "degrees Celsius";
            //
            // Form1
            //
            this.Controls.Add(this.tcAmpMode);
            this.Controls.Add(this.gbxAmpInterface);
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(402, 477);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "Form1";
            this.Text = "Amplifier Control";
            this.Load += FormLoad;
            this.FormClosed += FormClose;
            this.cbxAmpWaitSRQ.CheckedChanged += AmpWaitSRQ;
            this.cbxAmpGpibMode.CheckedChanged += GpibModeChk;
            this.gbxAmpInterface.ResumeLayout(false);
            this.gbxAmpInterface.PerformLayout();
            this.tcAmpMode.ResumeLayout(false);
            this.tabAmpPanel.ResumeLayout(false);
            this.tabAmpPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpGsiPanel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpLocalLockout)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpFault)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpInterlock)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpButton)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpDisplay)).EndInit();
            this.tabAmpManual.ResumeLayout(false);
            this.tabAmpManual.PerformLayout();
            this.GroupBox5.ResumeLayout(false);
            this.GroupBox5.PerformLayout();
            this.GroupBox6.ResumeLayout(false);
            this.GroupBox6.PerformLayout();
            this.tabAmpInternal.ResumeLayout(false);
            this.GroupBox7.ResumeLayout(false);
            this.GroupBox7.PerformLayout();
            this.gbxInternal.ResumeLayout(false);
            this.gbxInternal.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpSerialNumber)).EndInit();
            this.tabAmpCalibrate.ResumeLayout(false);
            this.GroupBox9.ResumeLayout(false);
            this.GroupBox9.PerformLayout();
            this.GroupBox8.ResumeLayout(false);
            this.GroupBox8.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpTempLimit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpOutputLimit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpCooltime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpScaleFwd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpScaleRef)).EndInit();
            this.tabAmpAuto.ResumeLayout(false);
            this.tabAmpAuto.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbxAmpStatusPicture)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudAmpUpdateTime)).EndInit();
            this.tabAmpDebug.ResumeLayout(false);
            this.tabAmpDebug.PerformLayout();
            this.tabAmpUpdate.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
