Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.gbxAmpInterface = New System.Windows.Forms.GroupBox()
        Me.btnAmpScan = New System.Windows.Forms.Button()
        Me.lbxAmpDevice = New System.Windows.Forms.ListBox()
        Me.tbxAmpStatus = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAmpSDC = New System.Windows.Forms.Button()
        Me.btnAmpIFC = New System.Windows.Forms.Button()
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.LogSaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.tmrLogUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.tabAmplifier = New System.Windows.Forms.TabPage()
        Me.tcAmpMode = New System.Windows.Forms.TabControl()
        Me.tabAmpPanel = New System.Windows.Forms.TabPage()
        Me.pbxAmpGsiPanel = New System.Windows.Forms.PictureBox()
        Me.pbxAmpLocalLockout = New System.Windows.Forms.PictureBox()
        Me.pbxAmpFault = New System.Windows.Forms.PictureBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.lblAmpInterlock = New System.Windows.Forms.Label()
        Me.pbxAmpInterlock = New System.Windows.Forms.PictureBox()
        Me.pbxAmpButton = New System.Windows.Forms.PictureBox()
        Me.btnAmpPanel4 = New System.Windows.Forms.Button()
        Me.btnAmpPanel3 = New System.Windows.Forms.Button()
        Me.btnAmpPanel2 = New System.Windows.Forms.Button()
        Me.btnAmpPanel1 = New System.Windows.Forms.Button()
        Me.pbxAmpDisplay = New System.Windows.Forms.PictureBox()
        Me.tabAmpManual = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnAmpGsiCurrent = New System.Windows.Forms.Button()
        Me.btnAmpGsiStatus = New System.Windows.Forms.Button()
        Me.btnAmpGsiFTrip = New System.Windows.Forms.Button()
        Me.btnAmpGsiFLoc = New System.Windows.Forms.Button()
        Me.btnAmpType = New System.Windows.Forms.Button()
        Me.cbxAmpStartupState = New System.Windows.Forms.CheckBox()
        Me.btnAmpStartupStateGet = New System.Windows.Forms.Button()
        Me.btnAmpStandby2 = New System.Windows.Forms.Button()
        Me.tbxAmpManualCustom = New System.Windows.Forms.TextBox()
        Me.btnAmpManualCustom = New System.Windows.Forms.Button()
        Me.btnAmpLockedGet = New System.Windows.Forms.Button()
        Me.btnAmpUnlock = New System.Windows.Forms.Button()
        Me.btnAmpLock = New System.Windows.Forms.Button()
        Me.cbxAmpWaitSRQ = New System.Windows.Forms.CheckBox()
        Me.btnAmpOper = New System.Windows.Forms.Button()
        Me.btnAmpSupplyC = New System.Windows.Forms.Button()
        Me.btnAmpSupplyB = New System.Windows.Forms.Button()
        Me.btnAmpSupplyA = New System.Windows.Forms.Button()
        Me.btnAmpTemp = New System.Windows.Forms.Button()
        Me.btnAmpParallelPoll = New System.Windows.Forms.Button()
        Me.btnAmpSerialPoll = New System.Windows.Forms.Button()
        Me.btnAmpInterlock = New System.Windows.Forms.Button()
        Me.btnAmpFault = New System.Windows.Forms.Button()
        Me.btnAmpReflected = New System.Windows.Forms.Button()
        Me.btnAmpPower = New System.Windows.Forms.Button()
        Me.btnAmpMute = New System.Windows.Forms.Button()
        Me.btnAmpUnmute = New System.Windows.Forms.Button()
        Me.btnAmpRuntime = New System.Windows.Forms.Button()
        Me.btnAmpUptime = New System.Windows.Forms.Button()
        Me.btnAmpIdentify = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.tbxAmpResponse = New System.Windows.Forms.TextBox()
        Me.tabAmpInternal = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.tbxAmpInternalResponse = New System.Windows.Forms.TextBox()
        Me.gbxInternal = New System.Windows.Forms.GroupBox()
        Me.txtAmpSerialNumberText = New System.Windows.Forms.TextBox()
        Me.btnAmpSetSNText = New System.Windows.Forms.Button()
        Me.btnAmpClearTemp = New System.Windows.Forms.Button()
        Me.btnAmpDemoCheck = New System.Windows.Forms.Button()
        Me.btnAmpDemoOn = New System.Windows.Forms.Button()
        Me.btnAmpDemoOff = New System.Windows.Forms.Button()
        Me.tbxAmpSetModel = New System.Windows.Forms.TextBox()
        Me.tbxAmpSetMnuf = New System.Windows.Forms.TextBox()
        Me.btnAmpSetModel = New System.Windows.Forms.Button()
        Me.btnAmpSetManuf = New System.Windows.Forms.Button()
        Me.nudAmpSerialNumber = New System.Windows.Forms.NumericUpDown()
        Me.btnAmpClearTime = New System.Windows.Forms.Button()
        Me.btnAmpSetSN = New System.Windows.Forms.Button()
        Me.tabAmpCalibrate = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.tbxAmpCalibrateResponse = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblAmpCal4 = New System.Windows.Forms.Label()
        Me.lblAmpCal2 = New System.Windows.Forms.Label()
        Me.lblAmpCal6_2 = New System.Windows.Forms.Label()
        Me.nudAmpTempLimit = New System.Windows.Forms.NumericUpDown()
        Me.btnAmpGetTempLimit = New System.Windows.Forms.Button()
        Me.btnAmpSetTempLimit = New System.Windows.Forms.Button()
        Me.lblAmpCal6 = New System.Windows.Forms.Label()
        Me.lblAmpCal5_2 = New System.Windows.Forms.Label()
        Me.lblAmpCal7_2 = New System.Windows.Forms.Label()
        Me.nudAmpOutputLimit = New System.Windows.Forms.NumericUpDown()
        Me.btnAmpGetOutputLimit = New System.Windows.Forms.Button()
        Me.btnAmpSetOutputLimit = New System.Windows.Forms.Button()
        Me.lblAmpCal5 = New System.Windows.Forms.Label()
        Me.btnAmpSetScaleFwd = New System.Windows.Forms.Button()
        Me.nudAmpCooltime = New System.Windows.Forms.NumericUpDown()
        Me.btnAmpSetScaleRef = New System.Windows.Forms.Button()
        Me.btnAmpGetCooltime = New System.Windows.Forms.Button()
        Me.nudAmpScaleFwd = New System.Windows.Forms.NumericUpDown()
        Me.btnAmpSetCooltime = New System.Windows.Forms.Button()
        Me.nudAmpScaleRef = New System.Windows.Forms.NumericUpDown()
        Me.lblAmpCal7 = New System.Windows.Forms.Label()
        Me.btnAmpScaleFwdGet = New System.Windows.Forms.Button()
        Me.btnAmpScaleRefGet2 = New System.Windows.Forms.Button()
        Me.btnAmpScaleRefGet = New System.Windows.Forms.Button()
        Me.btnAmpSetScaleRef2 = New System.Windows.Forms.Button()
        Me.btnAmpSetScaleFwd2 = New System.Windows.Forms.Button()
        Me.lblAmpCal3 = New System.Windows.Forms.Label()
        Me.btnAmpScaleFwdGet2 = New System.Windows.Forms.Button()
        Me.lblAmpCal1 = New System.Windows.Forms.Label()
        Me.tabAmpAuto = New System.Windows.Forms.TabPage()
        Me.tbxAmpCustomAuto = New System.Windows.Forms.TextBox()
        Me.tbxAmpCustomAutoQuery = New System.Windows.Forms.TextBox()
        Me.pbxAmpStatusPicture = New System.Windows.Forms.PictureBox()
        Me.cbxAmpAutoErrorBehaviour = New System.Windows.Forms.CheckBox()
        Me.cbxAmpLocked = New System.Windows.Forms.CheckBox()
        Me.btnAmpStandby = New System.Windows.Forms.Button()
        Me.tbxAmpTemperature = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.cbxAmpOperate = New System.Windows.Forms.CheckBox()
        Me.cbxAmpInterlock = New System.Windows.Forms.CheckBox()
        Me.cbxAmpFault = New System.Windows.Forms.CheckBox()
        Me.lblAmpSerPoll = New System.Windows.Forms.Label()
        Me.tbxAmpSerPoll = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.nudAmpUpdateTime = New System.Windows.Forms.NumericUpDown()
        Me.tbxAmpReflected = New System.Windows.Forms.TextBox()
        Me.lblAmpReflected = New System.Windows.Forms.Label()
        Me.tbxAmpPower = New System.Windows.Forms.TextBox()
        Me.lblAmpPower = New System.Windows.Forms.Label()
        Me.tbxAmpRuntime = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.tbxAmpUptime = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.tbxAmpIdentify = New System.Windows.Forms.TextBox()
        Me.tabAmpDebug = New System.Windows.Forms.TabPage()
        Me.tbxAmpList = New System.Windows.Forms.TextBox()
        Me.btnAmpList = New System.Windows.Forms.Button()
        Me.tabAmpUpdate = New System.Windows.Forms.TabPage()
        Me.btnAmpUpdateVerify = New System.Windows.Forms.Button()
        Me.btnAmpUpdateQuery = New System.Windows.Forms.Button()
        Me.btnAmpUpdateProgram = New System.Windows.Forms.Button()
        Me.btnAmpUpdateErase = New System.Windows.Forms.Button()
        Me.btnAmpUpdateReset = New System.Windows.Forms.Button()
        Me.progbarAmpUpdate = New System.Windows.Forms.ProgressBar()
        Me.lbxAmpUpdateListbox = New System.Windows.Forms.ListBox()
        Me.btnAmpUpdateStopBootload = New System.Windows.Forms.Button()
        Me.btnAmpUpdateOpenHexfile = New System.Windows.Forms.Button()
        Me.btnAmpBootload = New System.Windows.Forms.Button()
        Me.tabSignalGen = New System.Windows.Forms.TabPage()
        Me.tcSigMode = New System.Windows.Forms.TabControl()
        Me.tabSigManual = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnSigSendCustom1 = New System.Windows.Forms.Button()
        Me.tbxSigSendCustom1 = New System.Windows.Forms.TextBox()
        Me.btnSigSendCustom2 = New System.Windows.Forms.Button()
        Me.tbxSigSendCustom2 = New System.Windows.Forms.TextBox()
        Me.cbxSigWaitSRQ = New System.Windows.Forms.CheckBox()
        Me.btnSigRegisters = New System.Windows.Forms.Button()
        Me.btnSigSetCommands = New System.Windows.Forms.Button()
        Me.btnSigAmplitude = New System.Windows.Forms.Button()
        Me.btnSigReset = New System.Windows.Forms.Button()
        Me.btnSigInit = New System.Windows.Forms.Button()
        Me.btnSigParPoll = New System.Windows.Forms.Button()
        Me.btnSigSerPoll = New System.Windows.Forms.Button()
        Me.btnSigFreq = New System.Windows.Forms.Button()
        Me.btnSigIdentify = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.tbxSigResponse = New System.Windows.Forms.TextBox()
        Me.tabSigAuto = New System.Windows.Forms.TabPage()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSigScan = New System.Windows.Forms.Button()
        Me.lbxSigDevice = New System.Windows.Forms.ListBox()
        Me.tbxSigStatus = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.btnSigSDC = New System.Windows.Forms.Button()
        Me.btnSigIFC = New System.Windows.Forms.Button()
        Me.tabPowerMeter = New System.Windows.Forms.TabPage()
        Me.tcMeterMode = New System.Windows.Forms.TabControl()
        Me.tcMeterManual = New System.Windows.Forms.TabPage()
        Me.gbxCommands = New System.Windows.Forms.GroupBox()
        Me.btnMeterCheck = New System.Windows.Forms.Button()
        Me.btnMeterCustomSend1 = New System.Windows.Forms.Button()
        Me.tbxMeterCustomSend1 = New System.Windows.Forms.TextBox()
        Me.btnMeterCustomSend2 = New System.Windows.Forms.Button()
        Me.tbxMeterCustomSend2 = New System.Windows.Forms.TextBox()
        Me.cbxMeterWaitSRQ = New System.Windows.Forms.CheckBox()
        Me.btnMeterRegisters = New System.Windows.Forms.Button()
        Me.btnMeterSetCommands = New System.Windows.Forms.Button()
        Me.btnMeterMeasureB = New System.Windows.Forms.Button()
        Me.btnMeterReset = New System.Windows.Forms.Button()
        Me.btnMeterInit = New System.Windows.Forms.Button()
        Me.btnMeterParPoll = New System.Windows.Forms.Button()
        Me.btnMeterSerPoll = New System.Windows.Forms.Button()
        Me.btnMeterMeasureA = New System.Windows.Forms.Button()
        Me.btnMeterIdentify = New System.Windows.Forms.Button()
        Me.gbxResponse = New System.Windows.Forms.GroupBox()
        Me.tbxMeterResponse = New System.Windows.Forms.TextBox()
        Me.tcMeterAuto = New System.Windows.Forms.TabPage()
        Me.btnStandby = New System.Windows.Forms.Button()
        Me.tbxTemp = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cbxOperate = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbxInterlock = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxFault = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbxServiceRq = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.nudUpdateRate = New System.Windows.Forms.NumericUpDown()
        Me.tbxReflected = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbxPower = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbxRuntime = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbxUptime = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbxIdentify = New System.Windows.Forms.TextBox()
        Me.tcMeterLogging = New System.Windows.Forms.TabPage()
        Me.btnMeterLogBrowse = New System.Windows.Forms.Button()
        Me.btnMeterLogClear = New System.Windows.Forms.Button()
        Me.tbxMeterLogDisplay = New System.Windows.Forms.TextBox()
        Me.btnMeterLogStop = New System.Windows.Forms.Button()
        Me.btnMeterLogStart = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tbxMeterLogfile = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.nudMeterLogRate = New System.Windows.Forms.NumericUpDown()
        Me.tcMeterScript = New System.Windows.Forms.TabPage()
        Me.btnScriptEdit = New System.Windows.Forms.Button()
        Me.btnScriptAbort = New System.Windows.Forms.Button()
        Me.btnScriptExec = New System.Windows.Forms.Button()
        Me.btnScriptClear = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.tbxScriptFile = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.tbxScriptLog = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnMeterScan = New System.Windows.Forms.Button()
        Me.lbxMeterDevice = New System.Windows.Forms.ListBox()
        Me.tbxMeterStatus = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btnMeterSDC = New System.Windows.Forms.Button()
        Me.btnMeterIFC = New System.Windows.Forms.Button()
        Me.tabTesting = New System.Windows.Forms.TabPage()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.btnTestStop = New System.Windows.Forms.Button()
        Me.btnTestStart = New System.Windows.Forms.Button()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.nudTestTime3 = New System.Windows.Forms.NumericUpDown()
        Me.nudTestTime2 = New System.Windows.Forms.NumericUpDown()
        Me.nudTestTime1 = New System.Windows.Forms.NumericUpDown()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.nudTestFreq3 = New System.Windows.Forms.NumericUpDown()
        Me.nudTestFreq2 = New System.Windows.Forms.NumericUpDown()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.nudTestFreq1 = New System.Windows.Forms.NumericUpDown()
        Me.gbxAmpInterface.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tabAmplifier.SuspendLayout()
        Me.tcAmpMode.SuspendLayout()
        Me.tabAmpPanel.SuspendLayout()
        CType(Me.pbxAmpGsiPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxAmpLocalLockout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxAmpFault, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxAmpInterlock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxAmpButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxAmpDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAmpManual.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tabAmpInternal.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.gbxInternal.SuspendLayout()
        CType(Me.nudAmpSerialNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAmpCalibrate.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.nudAmpTempLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAmpOutputLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAmpCooltime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAmpScaleFwd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAmpScaleRef, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAmpAuto.SuspendLayout()
        CType(Me.pbxAmpStatusPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAmpUpdateTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAmpDebug.SuspendLayout()
        Me.tabAmpUpdate.SuspendLayout()
        Me.tabSignalGen.SuspendLayout()
        Me.tcSigMode.SuspendLayout()
        Me.tabSigManual.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tabSigAuto.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.tabPowerMeter.SuspendLayout()
        Me.tcMeterMode.SuspendLayout()
        Me.tcMeterManual.SuspendLayout()
        Me.gbxCommands.SuspendLayout()
        Me.gbxResponse.SuspendLayout()
        Me.tcMeterAuto.SuspendLayout()
        CType(Me.nudUpdateRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcMeterLogging.SuspendLayout()
        CType(Me.nudMeterLogRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcMeterScript.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabTesting.SuspendLayout()
        CType(Me.NumericUpDown7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestTime3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestTime2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestTime1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestFreq3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestFreq2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTestFreq1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbxAmpInterface
        '
        Me.gbxAmpInterface.Controls.Add(Me.btnAmpScan)
        Me.gbxAmpInterface.Controls.Add(Me.lbxAmpDevice)
        Me.gbxAmpInterface.Controls.Add(Me.tbxAmpStatus)
        Me.gbxAmpInterface.Controls.Add(Me.Label1)
        Me.gbxAmpInterface.Controls.Add(Me.btnAmpSDC)
        Me.gbxAmpInterface.Controls.Add(Me.btnAmpIFC)
        Me.gbxAmpInterface.Location = New System.Drawing.Point(6, 6)
        Me.gbxAmpInterface.Name = "gbxAmpInterface"
        Me.gbxAmpInterface.Size = New System.Drawing.Size(390, 100)
        Me.gbxAmpInterface.TabIndex = 5
        Me.gbxAmpInterface.TabStop = False
        Me.gbxAmpInterface.Text = "Interface"
        '
        'btnAmpScan
        '
        Me.btnAmpScan.Location = New System.Drawing.Point(7, 36)
        Me.btnAmpScan.Name = "btnAmpScan"
        Me.btnAmpScan.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpScan.TabIndex = 19
        Me.btnAmpScan.Text = "Scan"
        Me.btnAmpScan.UseVisualStyleBackColor = True
        '
        'lbxAmpDevice
        '
        Me.lbxAmpDevice.FormattingEnabled = True
        Me.lbxAmpDevice.Location = New System.Drawing.Point(88, 15)
        Me.lbxAmpDevice.Name = "lbxAmpDevice"
        Me.lbxAmpDevice.Size = New System.Drawing.Size(188, 43)
        Me.lbxAmpDevice.TabIndex = 18
        '
        'tbxAmpStatus
        '
        Me.tbxAmpStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxAmpStatus.Location = New System.Drawing.Point(6, 72)
        Me.tbxAmpStatus.Name = "tbxAmpStatus"
        Me.tbxAmpStatus.Size = New System.Drawing.Size(369, 17)
        Me.tbxAmpStatus.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Device"
        '
        'btnAmpSDC
        '
        Me.btnAmpSDC.Location = New System.Drawing.Point(282, 43)
        Me.btnAmpSDC.Name = "btnAmpSDC"
        Me.btnAmpSDC.Size = New System.Drawing.Size(93, 23)
        Me.btnAmpSDC.TabIndex = 6
        Me.btnAmpSDC.Text = "Device Clear"
        Me.btnAmpSDC.UseVisualStyleBackColor = True
        '
        'btnAmpIFC
        '
        Me.btnAmpIFC.Location = New System.Drawing.Point(282, 15)
        Me.btnAmpIFC.Name = "btnAmpIFC"
        Me.btnAmpIFC.Size = New System.Drawing.Size(93, 23)
        Me.btnAmpIFC.TabIndex = 5
        Me.btnAmpIFC.Text = "Interface Clear"
        Me.btnAmpIFC.UseVisualStyleBackColor = True
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.tabAmplifier)
        Me.TabControl.Controls.Add(Me.tabSignalGen)
        Me.TabControl.Controls.Add(Me.tabPowerMeter)
        Me.TabControl.Controls.Add(Me.tabTesting)
        Me.TabControl.Location = New System.Drawing.Point(4, 4)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(409, 506)
        Me.TabControl.TabIndex = 9
        '
        'tabAmplifier
        '
        Me.tabAmplifier.Controls.Add(Me.tcAmpMode)
        Me.tabAmplifier.Controls.Add(Me.gbxAmpInterface)
        Me.tabAmplifier.Location = New System.Drawing.Point(4, 22)
        Me.tabAmplifier.Name = "tabAmplifier"
        Me.tabAmplifier.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAmplifier.Size = New System.Drawing.Size(401, 480)
        Me.tabAmplifier.TabIndex = 0
        Me.tabAmplifier.Text = "Amplifier"
        Me.tabAmplifier.UseVisualStyleBackColor = True
        '
        'tcAmpMode
        '
        Me.tcAmpMode.Controls.Add(Me.tabAmpPanel)
        Me.tcAmpMode.Controls.Add(Me.tabAmpManual)
        Me.tcAmpMode.Controls.Add(Me.tabAmpInternal)
        Me.tcAmpMode.Controls.Add(Me.tabAmpCalibrate)
        Me.tcAmpMode.Controls.Add(Me.tabAmpAuto)
        Me.tcAmpMode.Controls.Add(Me.tabAmpDebug)
        Me.tcAmpMode.Controls.Add(Me.tabAmpUpdate)
        Me.tcAmpMode.Location = New System.Drawing.Point(6, 112)
        Me.tcAmpMode.Name = "tcAmpMode"
        Me.tcAmpMode.SelectedIndex = 0
        Me.tcAmpMode.Size = New System.Drawing.Size(390, 359)
        Me.tcAmpMode.TabIndex = 9
        '
        'tabAmpPanel
        '
        Me.tabAmpPanel.Controls.Add(Me.pbxAmpGsiPanel)
        Me.tabAmpPanel.Controls.Add(Me.pbxAmpLocalLockout)
        Me.tabAmpPanel.Controls.Add(Me.pbxAmpFault)
        Me.tabAmpPanel.Controls.Add(Me.Label34)
        Me.tabAmpPanel.Controls.Add(Me.Label33)
        Me.tabAmpPanel.Controls.Add(Me.lblAmpInterlock)
        Me.tabAmpPanel.Controls.Add(Me.pbxAmpInterlock)
        Me.tabAmpPanel.Controls.Add(Me.pbxAmpButton)
        Me.tabAmpPanel.Controls.Add(Me.btnAmpPanel4)
        Me.tabAmpPanel.Controls.Add(Me.btnAmpPanel3)
        Me.tabAmpPanel.Controls.Add(Me.btnAmpPanel2)
        Me.tabAmpPanel.Controls.Add(Me.btnAmpPanel1)
        Me.tabAmpPanel.Controls.Add(Me.pbxAmpDisplay)
        Me.tabAmpPanel.Location = New System.Drawing.Point(4, 22)
        Me.tabAmpPanel.Name = "tabAmpPanel"
        Me.tabAmpPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAmpPanel.Size = New System.Drawing.Size(382, 333)
        Me.tabAmpPanel.TabIndex = 4
        Me.tabAmpPanel.Text = "Front Panel"
        Me.tabAmpPanel.UseVisualStyleBackColor = True
        '
        'pbxAmpGsiPanel
        '
        Me.pbxAmpGsiPanel.Location = New System.Drawing.Point(100, 74)
        Me.pbxAmpGsiPanel.Name = "pbxAmpGsiPanel"
        Me.pbxAmpGsiPanel.Size = New System.Drawing.Size(48, 121)
        Me.pbxAmpGsiPanel.TabIndex = 14
        Me.pbxAmpGsiPanel.TabStop = False
        '
        'pbxAmpLocalLockout
        '
        Me.pbxAmpLocalLockout.Location = New System.Drawing.Point(364, 123)
        Me.pbxAmpLocalLockout.Name = "pbxAmpLocalLockout"
        Me.pbxAmpLocalLockout.Size = New System.Drawing.Size(15, 15)
        Me.pbxAmpLocalLockout.TabIndex = 13
        Me.pbxAmpLocalLockout.TabStop = False
        '
        'pbxAmpFault
        '
        Me.pbxAmpFault.Location = New System.Drawing.Point(364, 74)
        Me.pbxAmpFault.Name = "pbxAmpFault"
        Me.pbxAmpFault.Size = New System.Drawing.Size(15, 15)
        Me.pbxAmpFault.TabIndex = 12
        Me.pbxAmpFault.TabStop = False
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(385, 125)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(75, 13)
        Me.Label34.TabIndex = 11
        Me.Label34.Text = "Local Lockout"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(385, 76)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(30, 13)
        Me.Label33.TabIndex = 10
        Me.Label33.Text = "Fault"
        '
        'lblAmpInterlock
        '
        Me.lblAmpInterlock.AutoSize = True
        Me.lblAmpInterlock.Location = New System.Drawing.Point(385, 99)
        Me.lblAmpInterlock.Name = "lblAmpInterlock"
        Me.lblAmpInterlock.Size = New System.Drawing.Size(48, 13)
        Me.lblAmpInterlock.TabIndex = 9
        Me.lblAmpInterlock.Text = "Interlock"
        '
        'pbxAmpInterlock
        '
        Me.pbxAmpInterlock.Location = New System.Drawing.Point(364, 97)
        Me.pbxAmpInterlock.Name = "pbxAmpInterlock"
        Me.pbxAmpInterlock.Size = New System.Drawing.Size(15, 15)
        Me.pbxAmpInterlock.TabIndex = 8
        Me.pbxAmpInterlock.TabStop = False
        '
        'pbxAmpButton
        '
        Me.pbxAmpButton.Location = New System.Drawing.Point(43, 79)
        Me.pbxAmpButton.Name = "pbxAmpButton"
        Me.pbxAmpButton.Size = New System.Drawing.Size(50, 50)
        Me.pbxAmpButton.TabIndex = 7
        Me.pbxAmpButton.TabStop = False
        '
        'btnAmpPanel4
        '
        Me.btnAmpPanel4.Location = New System.Drawing.Point(292, 145)
        Me.btnAmpPanel4.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.btnAmpPanel4.Name = "btnAmpPanel4"
        Me.btnAmpPanel4.Size = New System.Drawing.Size(64, 23)
        Me.btnAmpPanel4.TabIndex = 6
        Me.btnAmpPanel4.UseVisualStyleBackColor = True
        '
        'btnAmpPanel3
        '
        Me.btnAmpPanel3.Location = New System.Drawing.Point(228, 145)
        Me.btnAmpPanel3.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.btnAmpPanel3.Name = "btnAmpPanel3"
        Me.btnAmpPanel3.Size = New System.Drawing.Size(64, 23)
        Me.btnAmpPanel3.TabIndex = 5
        Me.btnAmpPanel3.UseVisualStyleBackColor = True
        '
        'btnAmpPanel2
        '
        Me.btnAmpPanel2.Location = New System.Drawing.Point(164, 145)
        Me.btnAmpPanel2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.btnAmpPanel2.Name = "btnAmpPanel2"
        Me.btnAmpPanel2.Size = New System.Drawing.Size(64, 23)
        Me.btnAmpPanel2.TabIndex = 4
        Me.btnAmpPanel2.UseVisualStyleBackColor = True
        '
        'btnAmpPanel1
        '
        Me.btnAmpPanel1.Location = New System.Drawing.Point(100, 145)
        Me.btnAmpPanel1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.btnAmpPanel1.Name = "btnAmpPanel1"
        Me.btnAmpPanel1.Size = New System.Drawing.Size(64, 23)
        Me.btnAmpPanel1.TabIndex = 3
        Me.btnAmpPanel1.UseVisualStyleBackColor = True
        '
        'pbxAmpDisplay
        '
        Me.pbxAmpDisplay.Location = New System.Drawing.Point(100, 74)
        Me.pbxAmpDisplay.Name = "pbxAmpDisplay"
        Me.pbxAmpDisplay.Size = New System.Drawing.Size(256, 64)
        Me.pbxAmpDisplay.TabIndex = 0
        Me.pbxAmpDisplay.TabStop = False
        '
        'tabAmpManual
        '
        Me.tabAmpManual.Controls.Add(Me.GroupBox5)
        Me.tabAmpManual.Controls.Add(Me.GroupBox6)
        Me.tabAmpManual.Location = New System.Drawing.Point(4, 22)
        Me.tabAmpManual.Name = "tabAmpManual"
        Me.tabAmpManual.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAmpManual.Size = New System.Drawing.Size(382, 333)
        Me.tabAmpManual.TabIndex = 0
        Me.tabAmpManual.Text = "Manual"
        Me.tabAmpManual.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.AutoSize = True
        Me.GroupBox5.Controls.Add(Me.btnAmpGsiCurrent)
        Me.GroupBox5.Controls.Add(Me.btnAmpGsiStatus)
        Me.GroupBox5.Controls.Add(Me.btnAmpGsiFTrip)
        Me.GroupBox5.Controls.Add(Me.btnAmpGsiFLoc)
        Me.GroupBox5.Controls.Add(Me.btnAmpType)
        Me.GroupBox5.Controls.Add(Me.cbxAmpStartupState)
        Me.GroupBox5.Controls.Add(Me.btnAmpStartupStateGet)
        Me.GroupBox5.Controls.Add(Me.btnAmpStandby2)
        Me.GroupBox5.Controls.Add(Me.tbxAmpManualCustom)
        Me.GroupBox5.Controls.Add(Me.btnAmpManualCustom)
        Me.GroupBox5.Controls.Add(Me.btnAmpLockedGet)
        Me.GroupBox5.Controls.Add(Me.btnAmpUnlock)
        Me.GroupBox5.Controls.Add(Me.btnAmpLock)
        Me.GroupBox5.Controls.Add(Me.cbxAmpWaitSRQ)
        Me.GroupBox5.Controls.Add(Me.btnAmpOper)
        Me.GroupBox5.Controls.Add(Me.btnAmpSupplyC)
        Me.GroupBox5.Controls.Add(Me.btnAmpSupplyB)
        Me.GroupBox5.Controls.Add(Me.btnAmpSupplyA)
        Me.GroupBox5.Controls.Add(Me.btnAmpTemp)
        Me.GroupBox5.Controls.Add(Me.btnAmpParallelPoll)
        Me.GroupBox5.Controls.Add(Me.btnAmpSerialPoll)
        Me.GroupBox5.Controls.Add(Me.btnAmpInterlock)
        Me.GroupBox5.Controls.Add(Me.btnAmpFault)
        Me.GroupBox5.Controls.Add(Me.btnAmpReflected)
        Me.GroupBox5.Controls.Add(Me.btnAmpPower)
        Me.GroupBox5.Controls.Add(Me.btnAmpMute)
        Me.GroupBox5.Controls.Add(Me.btnAmpUnmute)
        Me.GroupBox5.Controls.Add(Me.btnAmpRuntime)
        Me.GroupBox5.Controls.Add(Me.btnAmpUptime)
        Me.GroupBox5.Controls.Add(Me.btnAmpIdentify)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(367, 284)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Commands"
        '
        'btnAmpGsiCurrent
        '
        Me.btnAmpGsiCurrent.Location = New System.Drawing.Point(283, 19)
        Me.btnAmpGsiCurrent.Name = "btnAmpGsiCurrent"
        Me.btnAmpGsiCurrent.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpGsiCurrent.TabIndex = 29
        Me.btnAmpGsiCurrent.Text = "Current?"
        Me.btnAmpGsiCurrent.UseVisualStyleBackColor = True
        '
        'btnAmpGsiStatus
        '
        Me.btnAmpGsiStatus.Location = New System.Drawing.Point(283, 75)
        Me.btnAmpGsiStatus.Name = "btnAmpGsiStatus"
        Me.btnAmpGsiStatus.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpGsiStatus.TabIndex = 28
        Me.btnAmpGsiStatus.Text = "Status?"
        Me.btnAmpGsiStatus.UseVisualStyleBackColor = True
        '
        'btnAmpGsiFTrip
        '
        Me.btnAmpGsiFTrip.Location = New System.Drawing.Point(203, 75)
        Me.btnAmpGsiFTrip.Name = "btnAmpGsiFTrip"
        Me.btnAmpGsiFTrip.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpGsiFTrip.TabIndex = 27
        Me.btnAmpGsiFTrip.Text = "F_Trip?"
        Me.btnAmpGsiFTrip.UseVisualStyleBackColor = True
        '
        'btnAmpGsiFLoc
        '
        Me.btnAmpGsiFLoc.Location = New System.Drawing.Point(122, 75)
        Me.btnAmpGsiFLoc.Name = "btnAmpGsiFLoc"
        Me.btnAmpGsiFLoc.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpGsiFLoc.TabIndex = 26
        Me.btnAmpGsiFLoc.Text = "F_Loc?"
        Me.btnAmpGsiFLoc.UseVisualStyleBackColor = True
        '
        'btnAmpType
        '
        Me.btnAmpType.Location = New System.Drawing.Point(6, 48)
        Me.btnAmpType.Name = "btnAmpType"
        Me.btnAmpType.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpType.TabIndex = 25
        Me.btnAmpType.Text = "Type?"
        Me.btnAmpType.UseVisualStyleBackColor = True
        '
        'cbxAmpStartupState
        '
        Me.cbxAmpStartupState.AutoSize = True
        Me.cbxAmpStartupState.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpStartupState.Location = New System.Drawing.Point(102, 199)
        Me.cbxAmpStartupState.Name = "cbxAmpStartupState"
        Me.cbxAmpStartupState.Size = New System.Drawing.Size(84, 17)
        Me.cbxAmpStartupState.TabIndex = 24
        Me.cbxAmpStartupState.Text = "Start at boot"
        Me.cbxAmpStartupState.UseVisualStyleBackColor = True
        '
        'btnAmpStartupStateGet
        '
        Me.btnAmpStartupStateGet.Location = New System.Drawing.Point(284, 195)
        Me.btnAmpStartupStateGet.Name = "btnAmpStartupStateGet"
        Me.btnAmpStartupStateGet.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpStartupStateGet.TabIndex = 23
        Me.btnAmpStartupStateGet.Text = "Check"
        Me.btnAmpStartupStateGet.UseVisualStyleBackColor = True
        '
        'btnAmpStandby2
        '
        Me.btnAmpStandby2.Location = New System.Drawing.Point(6, 193)
        Me.btnAmpStandby2.Name = "btnAmpStandby2"
        Me.btnAmpStandby2.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpStandby2.TabIndex = 21
        Me.btnAmpStandby2.Text = "Standby"
        Me.btnAmpStandby2.UseVisualStyleBackColor = True
        '
        'tbxAmpManualCustom
        '
        Me.tbxAmpManualCustom.Location = New System.Drawing.Point(6, 248)
        Me.tbxAmpManualCustom.Margin = New System.Windows.Forms.Padding(0)
        Me.tbxAmpManualCustom.Name = "tbxAmpManualCustom"
        Me.tbxAmpManualCustom.Size = New System.Drawing.Size(262, 20)
        Me.tbxAmpManualCustom.TabIndex = 3
        '
        'btnAmpManualCustom
        '
        Me.btnAmpManualCustom.Location = New System.Drawing.Point(274, 245)
        Me.btnAmpManualCustom.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAmpManualCustom.Name = "btnAmpManualCustom"
        Me.btnAmpManualCustom.Size = New System.Drawing.Size(86, 23)
        Me.btnAmpManualCustom.TabIndex = 20
        Me.btnAmpManualCustom.Text = "Send Custom"
        Me.btnAmpManualCustom.UseVisualStyleBackColor = True
        '
        'btnAmpLockedGet
        '
        Me.btnAmpLockedGet.Location = New System.Drawing.Point(284, 164)
        Me.btnAmpLockedGet.Name = "btnAmpLockedGet"
        Me.btnAmpLockedGet.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpLockedGet.TabIndex = 19
        Me.btnAmpLockedGet.Text = "Locked?"
        Me.btnAmpLockedGet.UseVisualStyleBackColor = True
        '
        'btnAmpUnlock
        '
        Me.btnAmpUnlock.Location = New System.Drawing.Point(204, 164)
        Me.btnAmpUnlock.Name = "btnAmpUnlock"
        Me.btnAmpUnlock.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpUnlock.TabIndex = 18
        Me.btnAmpUnlock.Text = "Unlock"
        Me.btnAmpUnlock.UseVisualStyleBackColor = True
        '
        'btnAmpLock
        '
        Me.btnAmpLock.Location = New System.Drawing.Point(123, 164)
        Me.btnAmpLock.Name = "btnAmpLock"
        Me.btnAmpLock.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpLock.TabIndex = 17
        Me.btnAmpLock.Text = "Lock"
        Me.btnAmpLock.UseVisualStyleBackColor = True
        '
        'cbxAmpWaitSRQ
        '
        Me.cbxAmpWaitSRQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxAmpWaitSRQ.AutoSize = True
        Me.cbxAmpWaitSRQ.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpWaitSRQ.Location = New System.Drawing.Point(190, 199)
        Me.cbxAmpWaitSRQ.Name = "cbxAmpWaitSRQ"
        Me.cbxAmpWaitSRQ.Size = New System.Drawing.Size(74, 17)
        Me.cbxAmpWaitSRQ.TabIndex = 16
        Me.cbxAmpWaitSRQ.Text = "Wait SRQ"
        Me.cbxAmpWaitSRQ.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpWaitSRQ.UseVisualStyleBackColor = True
        '
        'btnAmpOper
        '
        Me.btnAmpOper.Location = New System.Drawing.Point(283, 48)
        Me.btnAmpOper.Name = "btnAmpOper"
        Me.btnAmpOper.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpOper.TabIndex = 15
        Me.btnAmpOper.Text = "Operate?"
        Me.btnAmpOper.UseVisualStyleBackColor = True
        '
        'btnAmpSupplyC
        '
        Me.btnAmpSupplyC.Location = New System.Drawing.Point(283, 135)
        Me.btnAmpSupplyC.Name = "btnAmpSupplyC"
        Me.btnAmpSupplyC.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpSupplyC.TabIndex = 14
        Me.btnAmpSupplyC.Text = "Supply C?"
        Me.btnAmpSupplyC.UseVisualStyleBackColor = True
        '
        'btnAmpSupplyB
        '
        Me.btnAmpSupplyB.Location = New System.Drawing.Point(204, 135)
        Me.btnAmpSupplyB.Name = "btnAmpSupplyB"
        Me.btnAmpSupplyB.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpSupplyB.TabIndex = 13
        Me.btnAmpSupplyB.Text = "Supply B?"
        Me.btnAmpSupplyB.UseVisualStyleBackColor = True
        '
        'btnAmpSupplyA
        '
        Me.btnAmpSupplyA.Location = New System.Drawing.Point(122, 135)
        Me.btnAmpSupplyA.Name = "btnAmpSupplyA"
        Me.btnAmpSupplyA.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpSupplyA.TabIndex = 12
        Me.btnAmpSupplyA.Text = "Supply A?"
        Me.btnAmpSupplyA.UseVisualStyleBackColor = True
        '
        'btnAmpTemp
        '
        Me.btnAmpTemp.Location = New System.Drawing.Point(283, 106)
        Me.btnAmpTemp.Name = "btnAmpTemp"
        Me.btnAmpTemp.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpTemp.TabIndex = 11
        Me.btnAmpTemp.Text = "Temperature?"
        Me.btnAmpTemp.UseVisualStyleBackColor = True
        '
        'btnAmpParallelPoll
        '
        Me.btnAmpParallelPoll.Location = New System.Drawing.Point(6, 104)
        Me.btnAmpParallelPoll.Name = "btnAmpParallelPoll"
        Me.btnAmpParallelPoll.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpParallelPoll.TabIndex = 10
        Me.btnAmpParallelPoll.Text = "Parallel Poll"
        Me.btnAmpParallelPoll.UseVisualStyleBackColor = True
        '
        'btnAmpSerialPoll
        '
        Me.btnAmpSerialPoll.Location = New System.Drawing.Point(6, 75)
        Me.btnAmpSerialPoll.Name = "btnAmpSerialPoll"
        Me.btnAmpSerialPoll.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpSerialPoll.TabIndex = 9
        Me.btnAmpSerialPoll.Text = "Serial Poll"
        Me.btnAmpSerialPoll.UseVisualStyleBackColor = True
        '
        'btnAmpInterlock
        '
        Me.btnAmpInterlock.Location = New System.Drawing.Point(204, 48)
        Me.btnAmpInterlock.Name = "btnAmpInterlock"
        Me.btnAmpInterlock.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpInterlock.TabIndex = 8
        Me.btnAmpInterlock.Text = "Interlock?"
        Me.btnAmpInterlock.UseVisualStyleBackColor = True
        '
        'btnAmpFault
        '
        Me.btnAmpFault.Location = New System.Drawing.Point(122, 48)
        Me.btnAmpFault.Name = "btnAmpFault"
        Me.btnAmpFault.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpFault.TabIndex = 7
        Me.btnAmpFault.Text = "Fault?"
        Me.btnAmpFault.UseVisualStyleBackColor = True
        '
        'btnAmpReflected
        '
        Me.btnAmpReflected.Location = New System.Drawing.Point(204, 19)
        Me.btnAmpReflected.Name = "btnAmpReflected"
        Me.btnAmpReflected.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpReflected.TabIndex = 6
        Me.btnAmpReflected.Text = "Reflected?"
        Me.btnAmpReflected.UseVisualStyleBackColor = True
        '
        'btnAmpPower
        '
        Me.btnAmpPower.Location = New System.Drawing.Point(123, 19)
        Me.btnAmpPower.Name = "btnAmpPower"
        Me.btnAmpPower.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpPower.TabIndex = 5
        Me.btnAmpPower.Text = "Power?"
        Me.btnAmpPower.UseVisualStyleBackColor = True
        '
        'btnAmpMute
        '
        Me.btnAmpMute.Location = New System.Drawing.Point(6, 164)
        Me.btnAmpMute.Name = "btnAmpMute"
        Me.btnAmpMute.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpMute.TabIndex = 4
        Me.btnAmpMute.Text = "Mute"
        Me.btnAmpMute.UseVisualStyleBackColor = True
        '
        'btnAmpUnmute
        '
        Me.btnAmpUnmute.Location = New System.Drawing.Point(6, 135)
        Me.btnAmpUnmute.Name = "btnAmpUnmute"
        Me.btnAmpUnmute.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpUnmute.TabIndex = 3
        Me.btnAmpUnmute.Text = "UnMute"
        Me.btnAmpUnmute.UseVisualStyleBackColor = True
        '
        'btnAmpRuntime
        '
        Me.btnAmpRuntime.Location = New System.Drawing.Point(203, 106)
        Me.btnAmpRuntime.Name = "btnAmpRuntime"
        Me.btnAmpRuntime.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpRuntime.TabIndex = 2
        Me.btnAmpRuntime.Text = "RunTime?"
        Me.btnAmpRuntime.UseVisualStyleBackColor = True
        '
        'btnAmpUptime
        '
        Me.btnAmpUptime.Location = New System.Drawing.Point(123, 106)
        Me.btnAmpUptime.Name = "btnAmpUptime"
        Me.btnAmpUptime.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpUptime.TabIndex = 1
        Me.btnAmpUptime.Text = "UpTime?"
        Me.btnAmpUptime.UseVisualStyleBackColor = True
        '
        'btnAmpIdentify
        '
        Me.btnAmpIdentify.Location = New System.Drawing.Point(6, 19)
        Me.btnAmpIdentify.Name = "btnAmpIdentify"
        Me.btnAmpIdentify.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpIdentify.TabIndex = 0
        Me.btnAmpIdentify.Text = "IDeNtify?"
        Me.btnAmpIdentify.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.tbxAmpResponse)
        Me.GroupBox6.Location = New System.Drawing.Point(5, 277)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(368, 50)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Response"
        '
        'tbxAmpResponse
        '
        Me.tbxAmpResponse.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxAmpResponse.Location = New System.Drawing.Point(7, 19)
        Me.tbxAmpResponse.Name = "tbxAmpResponse"
        Me.tbxAmpResponse.Size = New System.Drawing.Size(354, 22)
        Me.tbxAmpResponse.TabIndex = 2
        '
        'tabAmpInternal
        '
        Me.tabAmpInternal.Controls.Add(Me.GroupBox7)
        Me.tabAmpInternal.Controls.Add(Me.gbxInternal)
        Me.tabAmpInternal.Location = New System.Drawing.Point(4, 22)
        Me.tabAmpInternal.Name = "tabAmpInternal"
        Me.tabAmpInternal.Size = New System.Drawing.Size(382, 333)
        Me.tabAmpInternal.TabIndex = 3
        Me.tabAmpInternal.Text = "Internal"
        Me.tabAmpInternal.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.tbxAmpInternalResponse)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 277)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(368, 50)
        Me.GroupBox7.TabIndex = 8
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Response"
        '
        'tbxAmpInternalResponse
        '
        Me.tbxAmpInternalResponse.Location = New System.Drawing.Point(6, 19)
        Me.tbxAmpInternalResponse.Name = "tbxAmpInternalResponse"
        Me.tbxAmpInternalResponse.Size = New System.Drawing.Size(355, 20)
        Me.tbxAmpInternalResponse.TabIndex = 2
        '
        'gbxInternal
        '
        Me.gbxInternal.Controls.Add(Me.txtAmpSerialNumberText)
        Me.gbxInternal.Controls.Add(Me.btnAmpSetSNText)
        Me.gbxInternal.Controls.Add(Me.btnAmpClearTemp)
        Me.gbxInternal.Controls.Add(Me.btnAmpDemoCheck)
        Me.gbxInternal.Controls.Add(Me.btnAmpDemoOn)
        Me.gbxInternal.Controls.Add(Me.btnAmpDemoOff)
        Me.gbxInternal.Controls.Add(Me.tbxAmpSetModel)
        Me.gbxInternal.Controls.Add(Me.tbxAmpSetMnuf)
        Me.gbxInternal.Controls.Add(Me.btnAmpSetModel)
        Me.gbxInternal.Controls.Add(Me.btnAmpSetManuf)
        Me.gbxInternal.Controls.Add(Me.nudAmpSerialNumber)
        Me.gbxInternal.Controls.Add(Me.btnAmpClearTime)
        Me.gbxInternal.Controls.Add(Me.btnAmpSetSN)
        Me.gbxInternal.Location = New System.Drawing.Point(6, 6)
        Me.gbxInternal.Name = "gbxInternal"
        Me.gbxInternal.Size = New System.Drawing.Size(365, 265)
        Me.gbxInternal.TabIndex = 7
        Me.gbxInternal.TabStop = False
        Me.gbxInternal.Text = "Internal Commands"
        '
        'txtAmpSerialNumberText
        '
        Me.txtAmpSerialNumberText.Location = New System.Drawing.Point(115, 108)
        Me.txtAmpSerialNumberText.Name = "txtAmpSerialNumberText"
        Me.txtAmpSerialNumberText.Size = New System.Drawing.Size(151, 20)
        Me.txtAmpSerialNumberText.TabIndex = 36
        Me.txtAmpSerialNumberText.Text = "100001"
        '
        'btnAmpSetSNText
        '
        Me.btnAmpSetSNText.Location = New System.Drawing.Point(7, 106)
        Me.btnAmpSetSNText.Name = "btnAmpSetSNText"
        Me.btnAmpSetSNText.Size = New System.Drawing.Size(102, 23)
        Me.btnAmpSetSNText.TabIndex = 35
        Me.btnAmpSetSNText.Text = "Set Serial Text"
        Me.btnAmpSetSNText.UseVisualStyleBackColor = True
        '
        'btnAmpClearTemp
        '
        Me.btnAmpClearTemp.Location = New System.Drawing.Point(6, 48)
        Me.btnAmpClearTemp.Name = "btnAmpClearTemp"
        Me.btnAmpClearTemp.Size = New System.Drawing.Size(158, 23)
        Me.btnAmpClearTemp.TabIndex = 34
        Me.btnAmpClearTemp.Text = "Clear Maximum Temperatures"
        Me.btnAmpClearTemp.UseVisualStyleBackColor = True
        '
        'btnAmpDemoCheck
        '
        Me.btnAmpDemoCheck.Location = New System.Drawing.Point(188, 192)
        Me.btnAmpDemoCheck.Name = "btnAmpDemoCheck"
        Me.btnAmpDemoCheck.Size = New System.Drawing.Size(77, 23)
        Me.btnAmpDemoCheck.TabIndex = 16
        Me.btnAmpDemoCheck.Text = "Check Demo"
        Me.btnAmpDemoCheck.UseVisualStyleBackColor = True
        '
        'btnAmpDemoOn
        '
        Me.btnAmpDemoOn.Location = New System.Drawing.Point(77, 193)
        Me.btnAmpDemoOn.Name = "btnAmpDemoOn"
        Me.btnAmpDemoOn.Size = New System.Drawing.Size(65, 23)
        Me.btnAmpDemoOn.TabIndex = 15
        Me.btnAmpDemoOn.Text = "Demo On"
        Me.btnAmpDemoOn.UseVisualStyleBackColor = True
        '
        'btnAmpDemoOff
        '
        Me.btnAmpDemoOff.Location = New System.Drawing.Point(6, 193)
        Me.btnAmpDemoOff.Name = "btnAmpDemoOff"
        Me.btnAmpDemoOff.Size = New System.Drawing.Size(65, 23)
        Me.btnAmpDemoOff.TabIndex = 14
        Me.btnAmpDemoOff.Text = "Demo Off"
        Me.btnAmpDemoOff.UseVisualStyleBackColor = True
        '
        'tbxAmpSetModel
        '
        Me.tbxAmpSetModel.Location = New System.Drawing.Point(114, 166)
        Me.tbxAmpSetModel.Name = "tbxAmpSetModel"
        Me.tbxAmpSetModel.Size = New System.Drawing.Size(151, 20)
        Me.tbxAmpSetModel.TabIndex = 13
        Me.tbxAmpSetModel.Text = "VBA500-250"
        '
        'tbxAmpSetMnuf
        '
        Me.tbxAmpSetMnuf.Location = New System.Drawing.Point(115, 137)
        Me.tbxAmpSetMnuf.Name = "tbxAmpSetMnuf"
        Me.tbxAmpSetMnuf.Size = New System.Drawing.Size(151, 20)
        Me.tbxAmpSetMnuf.TabIndex = 12
        Me.tbxAmpSetMnuf.Text = "SYDELIN"
        '
        'btnAmpSetModel
        '
        Me.btnAmpSetModel.Location = New System.Drawing.Point(6, 164)
        Me.btnAmpSetModel.Name = "btnAmpSetModel"
        Me.btnAmpSetModel.Size = New System.Drawing.Size(103, 23)
        Me.btnAmpSetModel.TabIndex = 11
        Me.btnAmpSetModel.Text = "Set Model"
        Me.btnAmpSetModel.UseVisualStyleBackColor = True
        '
        'btnAmpSetManuf
        '
        Me.btnAmpSetManuf.Location = New System.Drawing.Point(6, 135)
        Me.btnAmpSetManuf.Name = "btnAmpSetManuf"
        Me.btnAmpSetManuf.Size = New System.Drawing.Size(103, 23)
        Me.btnAmpSetManuf.TabIndex = 10
        Me.btnAmpSetManuf.Text = "Set Manufacturer"
        Me.btnAmpSetManuf.UseVisualStyleBackColor = True
        '
        'nudAmpSerialNumber
        '
        Me.nudAmpSerialNumber.Location = New System.Drawing.Point(114, 77)
        Me.nudAmpSerialNumber.Maximum = New Decimal(New Integer() {199999, 0, 0, 0})
        Me.nudAmpSerialNumber.Minimum = New Decimal(New Integer() {40000, 0, 0, 0})
        Me.nudAmpSerialNumber.Name = "nudAmpSerialNumber"
        Me.nudAmpSerialNumber.Size = New System.Drawing.Size(151, 20)
        Me.nudAmpSerialNumber.TabIndex = 8
        Me.nudAmpSerialNumber.Value = New Decimal(New Integer() {100001, 0, 0, 0})
        '
        'btnAmpClearTime
        '
        Me.btnAmpClearTime.Location = New System.Drawing.Point(6, 19)
        Me.btnAmpClearTime.Name = "btnAmpClearTime"
        Me.btnAmpClearTime.Size = New System.Drawing.Size(123, 23)
        Me.btnAmpClearTime.TabIndex = 9
        Me.btnAmpClearTime.Text = "Clear Cumulative Time"
        Me.btnAmpClearTime.UseVisualStyleBackColor = True
        '
        'btnAmpSetSN
        '
        Me.btnAmpSetSN.Location = New System.Drawing.Point(6, 77)
        Me.btnAmpSetSN.Name = "btnAmpSetSN"
        Me.btnAmpSetSN.Size = New System.Drawing.Size(102, 23)
        Me.btnAmpSetSN.TabIndex = 7
        Me.btnAmpSetSN.Text = "Set Serial Number"
        Me.btnAmpSetSN.UseVisualStyleBackColor = True
        '
        'tabAmpCalibrate
        '
        Me.tabAmpCalibrate.Controls.Add(Me.GroupBox9)
        Me.tabAmpCalibrate.Controls.Add(Me.GroupBox8)
        Me.tabAmpCalibrate.Location = New System.Drawing.Point(4, 22)
        Me.tabAmpCalibrate.Name = "tabAmpCalibrate"
        Me.tabAmpCalibrate.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAmpCalibrate.Size = New System.Drawing.Size(382, 333)
        Me.tabAmpCalibrate.TabIndex = 6
        Me.tabAmpCalibrate.Text = "Calibrate"
        Me.tabAmpCalibrate.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.tbxAmpCalibrateResponse)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 277)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(368, 50)
        Me.GroupBox9.TabIndex = 50
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Response"
        '
        'tbxAmpCalibrateResponse
        '
        Me.tbxAmpCalibrateResponse.Location = New System.Drawing.Point(7, 19)
        Me.tbxAmpCalibrateResponse.Name = "tbxAmpCalibrateResponse"
        Me.tbxAmpCalibrateResponse.Size = New System.Drawing.Size(354, 20)
        Me.tbxAmpCalibrateResponse.TabIndex = 2
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblAmpCal4)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal2)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal6_2)
        Me.GroupBox8.Controls.Add(Me.nudAmpTempLimit)
        Me.GroupBox8.Controls.Add(Me.btnAmpGetTempLimit)
        Me.GroupBox8.Controls.Add(Me.btnAmpSetTempLimit)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal6)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal5_2)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal7_2)
        Me.GroupBox8.Controls.Add(Me.nudAmpOutputLimit)
        Me.GroupBox8.Controls.Add(Me.btnAmpGetOutputLimit)
        Me.GroupBox8.Controls.Add(Me.btnAmpSetOutputLimit)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal5)
        Me.GroupBox8.Controls.Add(Me.btnAmpSetScaleFwd)
        Me.GroupBox8.Controls.Add(Me.nudAmpCooltime)
        Me.GroupBox8.Controls.Add(Me.btnAmpSetScaleRef)
        Me.GroupBox8.Controls.Add(Me.btnAmpGetCooltime)
        Me.GroupBox8.Controls.Add(Me.nudAmpScaleFwd)
        Me.GroupBox8.Controls.Add(Me.btnAmpSetCooltime)
        Me.GroupBox8.Controls.Add(Me.nudAmpScaleRef)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal7)
        Me.GroupBox8.Controls.Add(Me.btnAmpScaleFwdGet)
        Me.GroupBox8.Controls.Add(Me.btnAmpScaleRefGet2)
        Me.GroupBox8.Controls.Add(Me.btnAmpScaleRefGet)
        Me.GroupBox8.Controls.Add(Me.btnAmpSetScaleRef2)
        Me.GroupBox8.Controls.Add(Me.btnAmpSetScaleFwd2)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal3)
        Me.GroupBox8.Controls.Add(Me.btnAmpScaleFwdGet2)
        Me.GroupBox8.Controls.Add(Me.lblAmpCal1)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(368, 265)
        Me.GroupBox8.TabIndex = 49
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Calibration"
        '
        'lblAmpCal4
        '
        Me.lblAmpCal4.AutoSize = True
        Me.lblAmpCal4.Location = New System.Drawing.Point(6, 111)
        Me.lblAmpCal4.Name = "lblAmpCal4"
        Me.lblAmpCal4.Size = New System.Drawing.Size(31, 13)
        Me.lblAmpCal4.TabIndex = 61
        Me.lblAmpCal4.Text = "Cal 4"
        '
        'lblAmpCal2
        '
        Me.lblAmpCal2.AutoSize = True
        Me.lblAmpCal2.Location = New System.Drawing.Point(6, 53)
        Me.lblAmpCal2.Name = "lblAmpCal2"
        Me.lblAmpCal2.Size = New System.Drawing.Size(31, 13)
        Me.lblAmpCal2.TabIndex = 60
        Me.lblAmpCal2.Text = "Cal 2"
        '
        'lblAmpCal6_2
        '
        Me.lblAmpCal6_2.AutoSize = True
        Me.lblAmpCal6_2.Location = New System.Drawing.Point(287, 171)
        Me.lblAmpCal6_2.Name = "lblAmpCal6_2"
        Me.lblAmpCal6_2.Size = New System.Drawing.Size(81, 13)
        Me.lblAmpCal6_2.TabIndex = 59
        Me.lblAmpCal6_2.Text = "degrees Celsius"
        '
        'nudAmpTempLimit
        '
        Me.nudAmpTempLimit.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAmpTempLimit.Location = New System.Drawing.Point(147, 168)
        Me.nudAmpTempLimit.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nudAmpTempLimit.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAmpTempLimit.Name = "nudAmpTempLimit"
        Me.nudAmpTempLimit.Size = New System.Drawing.Size(81, 20)
        Me.nudAmpTempLimit.TabIndex = 58
        Me.nudAmpTempLimit.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'btnAmpGetTempLimit
        '
        Me.btnAmpGetTempLimit.Location = New System.Drawing.Point(234, 166)
        Me.btnAmpGetTempLimit.Name = "btnAmpGetTempLimit"
        Me.btnAmpGetTempLimit.Size = New System.Drawing.Size(47, 23)
        Me.btnAmpGetTempLimit.TabIndex = 57
        Me.btnAmpGetTempLimit.Text = "Get"
        Me.btnAmpGetTempLimit.UseVisualStyleBackColor = True
        '
        'btnAmpSetTempLimit
        '
        Me.btnAmpSetTempLimit.Location = New System.Drawing.Point(94, 166)
        Me.btnAmpSetTempLimit.Name = "btnAmpSetTempLimit"
        Me.btnAmpSetTempLimit.Size = New System.Drawing.Size(45, 23)
        Me.btnAmpSetTempLimit.TabIndex = 56
        Me.btnAmpSetTempLimit.Text = "Set"
        Me.btnAmpSetTempLimit.UseVisualStyleBackColor = True
        '
        'lblAmpCal6
        '
        Me.lblAmpCal6.AutoSize = True
        Me.lblAmpCal6.Location = New System.Drawing.Point(6, 170)
        Me.lblAmpCal6.Name = "lblAmpCal6"
        Me.lblAmpCal6.Size = New System.Drawing.Size(87, 13)
        Me.lblAmpCal6.TabIndex = 55
        Me.lblAmpCal6.Text = "Temperature limit"
        '
        'lblAmpCal5_2
        '
        Me.lblAmpCal5_2.AutoSize = True
        Me.lblAmpCal5_2.Location = New System.Drawing.Point(287, 142)
        Me.lblAmpCal5_2.Name = "lblAmpCal5_2"
        Me.lblAmpCal5_2.Size = New System.Drawing.Size(76, 13)
        Me.lblAmpCal5_2.TabIndex = 54
        Me.lblAmpCal5_2.Text = "% total fwd+ref"
        '
        'lblAmpCal7_2
        '
        Me.lblAmpCal7_2.AutoSize = True
        Me.lblAmpCal7_2.Location = New System.Drawing.Point(286, 199)
        Me.lblAmpCal7_2.Name = "lblAmpCal7_2"
        Me.lblAmpCal7_2.Size = New System.Drawing.Size(48, 13)
        Me.lblAmpCal7_2.TabIndex = 53
        Me.lblAmpCal7_2.Text = "x 100mS"
        '
        'nudAmpOutputLimit
        '
        Me.nudAmpOutputLimit.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAmpOutputLimit.Location = New System.Drawing.Point(147, 139)
        Me.nudAmpOutputLimit.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.nudAmpOutputLimit.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAmpOutputLimit.Name = "nudAmpOutputLimit"
        Me.nudAmpOutputLimit.Size = New System.Drawing.Size(81, 20)
        Me.nudAmpOutputLimit.TabIndex = 52
        Me.nudAmpOutputLimit.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'btnAmpGetOutputLimit
        '
        Me.btnAmpGetOutputLimit.Location = New System.Drawing.Point(234, 137)
        Me.btnAmpGetOutputLimit.Name = "btnAmpGetOutputLimit"
        Me.btnAmpGetOutputLimit.Size = New System.Drawing.Size(47, 23)
        Me.btnAmpGetOutputLimit.TabIndex = 51
        Me.btnAmpGetOutputLimit.Text = "Get"
        Me.btnAmpGetOutputLimit.UseVisualStyleBackColor = True
        '
        'btnAmpSetOutputLimit
        '
        Me.btnAmpSetOutputLimit.Location = New System.Drawing.Point(94, 137)
        Me.btnAmpSetOutputLimit.Name = "btnAmpSetOutputLimit"
        Me.btnAmpSetOutputLimit.Size = New System.Drawing.Size(45, 23)
        Me.btnAmpSetOutputLimit.TabIndex = 50
        Me.btnAmpSetOutputLimit.Text = "Set"
        Me.btnAmpSetOutputLimit.UseVisualStyleBackColor = True
        '
        'lblAmpCal5
        '
        Me.lblAmpCal5.AutoSize = True
        Me.lblAmpCal5.Location = New System.Drawing.Point(6, 141)
        Me.lblAmpCal5.Name = "lblAmpCal5"
        Me.lblAmpCal5.Size = New System.Drawing.Size(59, 13)
        Me.lblAmpCal5.TabIndex = 49
        Me.lblAmpCal5.Text = "Output limit"
        '
        'btnAmpSetScaleFwd
        '
        Me.btnAmpSetScaleFwd.Location = New System.Drawing.Point(94, 19)
        Me.btnAmpSetScaleFwd.Name = "btnAmpSetScaleFwd"
        Me.btnAmpSetScaleFwd.Size = New System.Drawing.Size(44, 23)
        Me.btnAmpSetScaleFwd.TabIndex = 33
        Me.btnAmpSetScaleFwd.Text = "Set 1"
        Me.btnAmpSetScaleFwd.UseVisualStyleBackColor = True
        '
        'nudAmpCooltime
        '
        Me.nudAmpCooltime.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAmpCooltime.Location = New System.Drawing.Point(147, 197)
        Me.nudAmpCooltime.Maximum = New Decimal(New Integer() {36000, 0, 0, 0})
        Me.nudAmpCooltime.Name = "nudAmpCooltime"
        Me.nudAmpCooltime.Size = New System.Drawing.Size(81, 20)
        Me.nudAmpCooltime.TabIndex = 48
        Me.nudAmpCooltime.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'btnAmpSetScaleRef
        '
        Me.btnAmpSetScaleRef.Location = New System.Drawing.Point(94, 77)
        Me.btnAmpSetScaleRef.Name = "btnAmpSetScaleRef"
        Me.btnAmpSetScaleRef.Size = New System.Drawing.Size(45, 23)
        Me.btnAmpSetScaleRef.TabIndex = 34
        Me.btnAmpSetScaleRef.Text = "Set 1"
        Me.btnAmpSetScaleRef.UseVisualStyleBackColor = True
        '
        'btnAmpGetCooltime
        '
        Me.btnAmpGetCooltime.Location = New System.Drawing.Point(234, 195)
        Me.btnAmpGetCooltime.Name = "btnAmpGetCooltime"
        Me.btnAmpGetCooltime.Size = New System.Drawing.Size(47, 23)
        Me.btnAmpGetCooltime.TabIndex = 47
        Me.btnAmpGetCooltime.Text = "Get"
        Me.btnAmpGetCooltime.UseVisualStyleBackColor = True
        '
        'nudAmpScaleFwd
        '
        Me.nudAmpScaleFwd.DecimalPlaces = 2
        Me.nudAmpScaleFwd.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudAmpScaleFwd.Location = New System.Drawing.Point(147, 19)
        Me.nudAmpScaleFwd.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAmpScaleFwd.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudAmpScaleFwd.Name = "nudAmpScaleFwd"
        Me.nudAmpScaleFwd.Size = New System.Drawing.Size(81, 20)
        Me.nudAmpScaleFwd.TabIndex = 35
        Me.nudAmpScaleFwd.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'btnAmpSetCooltime
        '
        Me.btnAmpSetCooltime.Location = New System.Drawing.Point(94, 195)
        Me.btnAmpSetCooltime.Name = "btnAmpSetCooltime"
        Me.btnAmpSetCooltime.Size = New System.Drawing.Size(45, 23)
        Me.btnAmpSetCooltime.TabIndex = 46
        Me.btnAmpSetCooltime.Text = "Set"
        Me.btnAmpSetCooltime.UseVisualStyleBackColor = True
        '
        'nudAmpScaleRef
        '
        Me.nudAmpScaleRef.DecimalPlaces = 2
        Me.nudAmpScaleRef.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudAmpScaleRef.Location = New System.Drawing.Point(148, 77)
        Me.nudAmpScaleRef.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAmpScaleRef.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudAmpScaleRef.Name = "nudAmpScaleRef"
        Me.nudAmpScaleRef.Size = New System.Drawing.Size(80, 20)
        Me.nudAmpScaleRef.TabIndex = 36
        Me.nudAmpScaleRef.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lblAmpCal7
        '
        Me.lblAmpCal7.AutoSize = True
        Me.lblAmpCal7.Location = New System.Drawing.Point(6, 199)
        Me.lblAmpCal7.Name = "lblAmpCal7"
        Me.lblAmpCal7.Size = New System.Drawing.Size(79, 13)
        Me.lblAmpCal7.TabIndex = 45
        Me.lblAmpCal7.Text = "Cool down time"
        '
        'btnAmpScaleFwdGet
        '
        Me.btnAmpScaleFwdGet.Location = New System.Drawing.Point(234, 19)
        Me.btnAmpScaleFwdGet.Name = "btnAmpScaleFwdGet"
        Me.btnAmpScaleFwdGet.Size = New System.Drawing.Size(47, 23)
        Me.btnAmpScaleFwdGet.TabIndex = 37
        Me.btnAmpScaleFwdGet.Text = "Get 1"
        Me.btnAmpScaleFwdGet.UseVisualStyleBackColor = True
        '
        'btnAmpScaleRefGet2
        '
        Me.btnAmpScaleRefGet2.Location = New System.Drawing.Point(234, 106)
        Me.btnAmpScaleRefGet2.Name = "btnAmpScaleRefGet2"
        Me.btnAmpScaleRefGet2.Size = New System.Drawing.Size(47, 23)
        Me.btnAmpScaleRefGet2.TabIndex = 44
        Me.btnAmpScaleRefGet2.Text = "Get 2"
        Me.btnAmpScaleRefGet2.UseVisualStyleBackColor = True
        '
        'btnAmpScaleRefGet
        '
        Me.btnAmpScaleRefGet.Location = New System.Drawing.Point(234, 77)
        Me.btnAmpScaleRefGet.Name = "btnAmpScaleRefGet"
        Me.btnAmpScaleRefGet.Size = New System.Drawing.Size(47, 23)
        Me.btnAmpScaleRefGet.TabIndex = 38
        Me.btnAmpScaleRefGet.Text = "Get 1"
        Me.btnAmpScaleRefGet.UseVisualStyleBackColor = True
        '
        'btnAmpSetScaleRef2
        '
        Me.btnAmpSetScaleRef2.Location = New System.Drawing.Point(94, 106)
        Me.btnAmpSetScaleRef2.Name = "btnAmpSetScaleRef2"
        Me.btnAmpSetScaleRef2.Size = New System.Drawing.Size(45, 23)
        Me.btnAmpSetScaleRef2.TabIndex = 43
        Me.btnAmpSetScaleRef2.Text = "Set 2"
        Me.btnAmpSetScaleRef2.UseVisualStyleBackColor = True
        '
        'btnAmpSetScaleFwd2
        '
        Me.btnAmpSetScaleFwd2.Location = New System.Drawing.Point(94, 48)
        Me.btnAmpSetScaleFwd2.Name = "btnAmpSetScaleFwd2"
        Me.btnAmpSetScaleFwd2.Size = New System.Drawing.Size(44, 23)
        Me.btnAmpSetScaleFwd2.TabIndex = 39
        Me.btnAmpSetScaleFwd2.Text = "Set 2"
        Me.btnAmpSetScaleFwd2.UseVisualStyleBackColor = True
        '
        'lblAmpCal3
        '
        Me.lblAmpCal3.AutoSize = True
        Me.lblAmpCal3.Location = New System.Drawing.Point(6, 82)
        Me.lblAmpCal3.Name = "lblAmpCal3"
        Me.lblAmpCal3.Size = New System.Drawing.Size(31, 13)
        Me.lblAmpCal3.TabIndex = 42
        Me.lblAmpCal3.Text = "Cal 3"
        '
        'btnAmpScaleFwdGet2
        '
        Me.btnAmpScaleFwdGet2.Location = New System.Drawing.Point(234, 48)
        Me.btnAmpScaleFwdGet2.Name = "btnAmpScaleFwdGet2"
        Me.btnAmpScaleFwdGet2.Size = New System.Drawing.Size(47, 23)
        Me.btnAmpScaleFwdGet2.TabIndex = 40
        Me.btnAmpScaleFwdGet2.Text = "Get 2"
        Me.btnAmpScaleFwdGet2.UseVisualStyleBackColor = True
        '
        'lblAmpCal1
        '
        Me.lblAmpCal1.AutoSize = True
        Me.lblAmpCal1.Location = New System.Drawing.Point(6, 24)
        Me.lblAmpCal1.Name = "lblAmpCal1"
        Me.lblAmpCal1.Size = New System.Drawing.Size(31, 13)
        Me.lblAmpCal1.TabIndex = 41
        Me.lblAmpCal1.Text = "Cal 1"
        '
        'tabAmpAuto
        '
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpCustomAuto)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpCustomAutoQuery)
        Me.tabAmpAuto.Controls.Add(Me.pbxAmpStatusPicture)
        Me.tabAmpAuto.Controls.Add(Me.cbxAmpAutoErrorBehaviour)
        Me.tabAmpAuto.Controls.Add(Me.cbxAmpLocked)
        Me.tabAmpAuto.Controls.Add(Me.btnAmpStandby)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpTemperature)
        Me.tabAmpAuto.Controls.Add(Me.Label38)
        Me.tabAmpAuto.Controls.Add(Me.cbxAmpOperate)
        Me.tabAmpAuto.Controls.Add(Me.cbxAmpInterlock)
        Me.tabAmpAuto.Controls.Add(Me.cbxAmpFault)
        Me.tabAmpAuto.Controls.Add(Me.lblAmpSerPoll)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpSerPoll)
        Me.tabAmpAuto.Controls.Add(Me.Label43)
        Me.tabAmpAuto.Controls.Add(Me.Label44)
        Me.tabAmpAuto.Controls.Add(Me.nudAmpUpdateTime)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpReflected)
        Me.tabAmpAuto.Controls.Add(Me.lblAmpReflected)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpPower)
        Me.tabAmpAuto.Controls.Add(Me.lblAmpPower)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpRuntime)
        Me.tabAmpAuto.Controls.Add(Me.Label47)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpUptime)
        Me.tabAmpAuto.Controls.Add(Me.Label48)
        Me.tabAmpAuto.Controls.Add(Me.Label49)
        Me.tabAmpAuto.Controls.Add(Me.tbxAmpIdentify)
        Me.tabAmpAuto.Location = New System.Drawing.Point(4, 22)
        Me.tabAmpAuto.Name = "tabAmpAuto"
        Me.tabAmpAuto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAmpAuto.Size = New System.Drawing.Size(382, 333)
        Me.tabAmpAuto.TabIndex = 1
        Me.tabAmpAuto.Text = "Auto"
        Me.tabAmpAuto.UseVisualStyleBackColor = True
        '
        'tbxAmpCustomAuto
        '
        Me.tbxAmpCustomAuto.Location = New System.Drawing.Point(153, 162)
        Me.tbxAmpCustomAuto.Name = "tbxAmpCustomAuto"
        Me.tbxAmpCustomAuto.Size = New System.Drawing.Size(216, 20)
        Me.tbxAmpCustomAuto.TabIndex = 31
        '
        'tbxAmpCustomAutoQuery
        '
        Me.tbxAmpCustomAutoQuery.Location = New System.Drawing.Point(18, 162)
        Me.tbxAmpCustomAutoQuery.Name = "tbxAmpCustomAutoQuery"
        Me.tbxAmpCustomAutoQuery.Size = New System.Drawing.Size(129, 20)
        Me.tbxAmpCustomAutoQuery.TabIndex = 30
        '
        'pbxAmpStatusPicture
        '
        Me.pbxAmpStatusPicture.Location = New System.Drawing.Point(18, 189)
        Me.pbxAmpStatusPicture.Name = "pbxAmpStatusPicture"
        Me.pbxAmpStatusPicture.Size = New System.Drawing.Size(353, 86)
        Me.pbxAmpStatusPicture.TabIndex = 29
        Me.pbxAmpStatusPicture.TabStop = False
        '
        'cbxAmpAutoErrorBehaviour
        '
        Me.cbxAmpAutoErrorBehaviour.AutoSize = True
        Me.cbxAmpAutoErrorBehaviour.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpAutoErrorBehaviour.Location = New System.Drawing.Point(277, 309)
        Me.cbxAmpAutoErrorBehaviour.Name = "cbxAmpAutoErrorBehaviour"
        Me.cbxAmpAutoErrorBehaviour.Size = New System.Drawing.Size(92, 17)
        Me.cbxAmpAutoErrorBehaviour.TabIndex = 28
        Me.cbxAmpAutoErrorBehaviour.Text = "Stop on errors"
        Me.cbxAmpAutoErrorBehaviour.UseVisualStyleBackColor = True
        '
        'cbxAmpLocked
        '
        Me.cbxAmpLocked.AutoSize = True
        Me.cbxAmpLocked.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpLocked.Location = New System.Drawing.Point(307, 138)
        Me.cbxAmpLocked.Name = "cbxAmpLocked"
        Me.cbxAmpLocked.Size = New System.Drawing.Size(62, 17)
        Me.cbxAmpLocked.TabIndex = 27
        Me.cbxAmpLocked.Text = "Locked"
        Me.cbxAmpLocked.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpLocked.UseVisualStyleBackColor = True
        '
        'btnAmpStandby
        '
        Me.btnAmpStandby.Location = New System.Drawing.Point(294, 107)
        Me.btnAmpStandby.Name = "btnAmpStandby"
        Me.btnAmpStandby.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpStandby.TabIndex = 25
        Me.btnAmpStandby.Text = "Standby"
        Me.btnAmpStandby.UseVisualStyleBackColor = True
        '
        'tbxAmpTemperature
        '
        Me.tbxAmpTemperature.Location = New System.Drawing.Point(84, 136)
        Me.tbxAmpTemperature.Name = "tbxAmpTemperature"
        Me.tbxAmpTemperature.Size = New System.Drawing.Size(188, 20)
        Me.tbxAmpTemperature.TabIndex = 24
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(11, 139)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(67, 13)
        Me.Label38.TabIndex = 23
        Me.Label38.Text = "Temperature"
        '
        'cbxAmpOperate
        '
        Me.cbxAmpOperate.AutoSize = True
        Me.cbxAmpOperate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpOperate.Location = New System.Drawing.Point(305, 35)
        Me.cbxAmpOperate.Name = "cbxAmpOperate"
        Me.cbxAmpOperate.Size = New System.Drawing.Size(64, 17)
        Me.cbxAmpOperate.TabIndex = 22
        Me.cbxAmpOperate.Text = "Operate"
        Me.cbxAmpOperate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpOperate.UseVisualStyleBackColor = True
        '
        'cbxAmpInterlock
        '
        Me.cbxAmpInterlock.AutoSize = True
        Me.cbxAmpInterlock.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpInterlock.Location = New System.Drawing.Point(302, 80)
        Me.cbxAmpInterlock.Name = "cbxAmpInterlock"
        Me.cbxAmpInterlock.Size = New System.Drawing.Size(67, 17)
        Me.cbxAmpInterlock.TabIndex = 20
        Me.cbxAmpInterlock.Text = "Interlock"
        Me.cbxAmpInterlock.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpInterlock.UseVisualStyleBackColor = True
        '
        'cbxAmpFault
        '
        Me.cbxAmpFault.AutoSize = True
        Me.cbxAmpFault.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpFault.Location = New System.Drawing.Point(320, 57)
        Me.cbxAmpFault.Name = "cbxAmpFault"
        Me.cbxAmpFault.Size = New System.Drawing.Size(49, 17)
        Me.cbxAmpFault.TabIndex = 18
        Me.cbxAmpFault.Text = "Fault"
        Me.cbxAmpFault.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAmpFault.UseVisualStyleBackColor = True
        '
        'lblAmpSerPoll
        '
        Me.lblAmpSerPoll.AutoSize = True
        Me.lblAmpSerPoll.Location = New System.Drawing.Point(13, 284)
        Me.lblAmpSerPoll.Name = "lblAmpSerPoll"
        Me.lblAmpSerPoll.Size = New System.Drawing.Size(53, 13)
        Me.lblAmpSerPoll.TabIndex = 17
        Me.lblAmpSerPoll.Text = "Serial Poll"
        '
        'tbxAmpSerPoll
        '
        Me.tbxAmpSerPoll.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxAmpSerPoll.Location = New System.Drawing.Point(84, 281)
        Me.tbxAmpSerPoll.Name = "tbxAmpSerPoll"
        Me.tbxAmpSerPoll.Size = New System.Drawing.Size(285, 21)
        Me.tbxAmpSerPoll.TabIndex = 9
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(183, 310)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(63, 13)
        Me.Label43.TabIndex = 14
        Me.Label43.Text = "milliseconds"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(11, 310)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(68, 13)
        Me.Label44.TabIndex = 13
        Me.Label44.Text = "Update Rate"
        '
        'nudAmpUpdateTime
        '
        Me.nudAmpUpdateTime.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudAmpUpdateTime.Location = New System.Drawing.Point(84, 307)
        Me.nudAmpUpdateTime.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudAmpUpdateTime.Name = "nudAmpUpdateTime"
        Me.nudAmpUpdateTime.Size = New System.Drawing.Size(93, 20)
        Me.nudAmpUpdateTime.TabIndex = 12
        '
        'tbxAmpReflected
        '
        Me.tbxAmpReflected.Location = New System.Drawing.Point(84, 58)
        Me.tbxAmpReflected.Name = "tbxAmpReflected"
        Me.tbxAmpReflected.Size = New System.Drawing.Size(188, 20)
        Me.tbxAmpReflected.TabIndex = 9
        '
        'lblAmpReflected
        '
        Me.lblAmpReflected.AutoSize = True
        Me.lblAmpReflected.Location = New System.Drawing.Point(11, 61)
        Me.lblAmpReflected.Name = "lblAmpReflected"
        Me.lblAmpReflected.Size = New System.Drawing.Size(53, 13)
        Me.lblAmpReflected.TabIndex = 8
        Me.lblAmpReflected.Text = "Reflected"
        '
        'tbxAmpPower
        '
        Me.tbxAmpPower.Location = New System.Drawing.Point(84, 32)
        Me.tbxAmpPower.Name = "tbxAmpPower"
        Me.tbxAmpPower.Size = New System.Drawing.Size(188, 20)
        Me.tbxAmpPower.TabIndex = 7
        '
        'lblAmpPower
        '
        Me.lblAmpPower.AutoSize = True
        Me.lblAmpPower.Location = New System.Drawing.Point(11, 35)
        Me.lblAmpPower.Name = "lblAmpPower"
        Me.lblAmpPower.Size = New System.Drawing.Size(37, 13)
        Me.lblAmpPower.TabIndex = 6
        Me.lblAmpPower.Text = "Power"
        '
        'tbxAmpRuntime
        '
        Me.tbxAmpRuntime.Location = New System.Drawing.Point(84, 110)
        Me.tbxAmpRuntime.Name = "tbxAmpRuntime"
        Me.tbxAmpRuntime.Size = New System.Drawing.Size(188, 20)
        Me.tbxAmpRuntime.TabIndex = 5
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(11, 113)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(46, 13)
        Me.Label47.TabIndex = 4
        Me.Label47.Text = "Runtime"
        '
        'tbxAmpUptime
        '
        Me.tbxAmpUptime.Location = New System.Drawing.Point(84, 84)
        Me.tbxAmpUptime.Name = "tbxAmpUptime"
        Me.tbxAmpUptime.Size = New System.Drawing.Size(188, 20)
        Me.tbxAmpUptime.TabIndex = 3
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(11, 87)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(40, 13)
        Me.Label48.TabIndex = 2
        Me.Label48.Text = "Uptime"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(11, 9)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(41, 13)
        Me.Label49.TabIndex = 1
        Me.Label49.Text = "Identify"
        '
        'tbxAmpIdentify
        '
        Me.tbxAmpIdentify.Location = New System.Drawing.Point(84, 6)
        Me.tbxAmpIdentify.Name = "tbxAmpIdentify"
        Me.tbxAmpIdentify.Size = New System.Drawing.Size(285, 20)
        Me.tbxAmpIdentify.TabIndex = 0
        '
        'tabAmpDebug
        '
        Me.tabAmpDebug.Controls.Add(Me.tbxAmpList)
        Me.tabAmpDebug.Controls.Add(Me.btnAmpList)
        Me.tabAmpDebug.Location = New System.Drawing.Point(4, 22)
        Me.tabAmpDebug.Name = "tabAmpDebug"
        Me.tabAmpDebug.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAmpDebug.Size = New System.Drawing.Size(382, 333)
        Me.tabAmpDebug.TabIndex = 2
        Me.tabAmpDebug.Text = "Debug"
        Me.tabAmpDebug.UseVisualStyleBackColor = True
        '
        'tbxAmpList
        '
        Me.tbxAmpList.Location = New System.Drawing.Point(10, 51)
        Me.tbxAmpList.Multiline = True
        Me.tbxAmpList.Name = "tbxAmpList"
        Me.tbxAmpList.Size = New System.Drawing.Size(352, 257)
        Me.tbxAmpList.TabIndex = 1
        '
        'btnAmpList
        '
        Me.btnAmpList.Location = New System.Drawing.Point(278, 22)
        Me.btnAmpList.Name = "btnAmpList"
        Me.btnAmpList.Size = New System.Drawing.Size(75, 23)
        Me.btnAmpList.TabIndex = 0
        Me.btnAmpList.Text = "List Values"
        Me.btnAmpList.UseVisualStyleBackColor = True
        '
        'tabAmpUpdate
        '
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpUpdateVerify)
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpUpdateQuery)
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpUpdateProgram)
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpUpdateErase)
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpUpdateReset)
        Me.tabAmpUpdate.Controls.Add(Me.progbarAmpUpdate)
        Me.tabAmpUpdate.Controls.Add(Me.lbxAmpUpdateListbox)
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpUpdateStopBootload)
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpUpdateOpenHexfile)
        Me.tabAmpUpdate.Controls.Add(Me.btnAmpBootload)
        Me.tabAmpUpdate.Location = New System.Drawing.Point(4, 22)
        Me.tabAmpUpdate.Name = "tabAmpUpdate"
        Me.tabAmpUpdate.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAmpUpdate.Size = New System.Drawing.Size(382, 333)
        Me.tabAmpUpdate.TabIndex = 5
        Me.tabAmpUpdate.Text = "Update"
        Me.tabAmpUpdate.UseVisualStyleBackColor = True
        '
        'btnAmpUpdateVerify
        '
        Me.btnAmpUpdateVerify.Enabled = False
        Me.btnAmpUpdateVerify.Location = New System.Drawing.Point(10, 168)
        Me.btnAmpUpdateVerify.Name = "btnAmpUpdateVerify"
        Me.btnAmpUpdateVerify.Size = New System.Drawing.Size(87, 23)
        Me.btnAmpUpdateVerify.TabIndex = 43
        Me.btnAmpUpdateVerify.Text = "Verify"
        Me.btnAmpUpdateVerify.UseVisualStyleBackColor = True
        '
        'btnAmpUpdateQuery
        '
        Me.btnAmpUpdateQuery.Enabled = False
        Me.btnAmpUpdateQuery.Location = New System.Drawing.Point(10, 35)
        Me.btnAmpUpdateQuery.Name = "btnAmpUpdateQuery"
        Me.btnAmpUpdateQuery.Size = New System.Drawing.Size(87, 23)
        Me.btnAmpUpdateQuery.TabIndex = 42
        Me.btnAmpUpdateQuery.Text = "Query"
        Me.btnAmpUpdateQuery.UseVisualStyleBackColor = True
        '
        'btnAmpUpdateProgram
        '
        Me.btnAmpUpdateProgram.Enabled = False
        Me.btnAmpUpdateProgram.Location = New System.Drawing.Point(10, 122)
        Me.btnAmpUpdateProgram.Name = "btnAmpUpdateProgram"
        Me.btnAmpUpdateProgram.Size = New System.Drawing.Size(87, 40)
        Me.btnAmpUpdateProgram.TabIndex = 41
        Me.btnAmpUpdateProgram.Text = "Program + Verify"
        Me.btnAmpUpdateProgram.UseVisualStyleBackColor = True
        '
        'btnAmpUpdateErase
        '
        Me.btnAmpUpdateErase.Enabled = False
        Me.btnAmpUpdateErase.Location = New System.Drawing.Point(10, 93)
        Me.btnAmpUpdateErase.Name = "btnAmpUpdateErase"
        Me.btnAmpUpdateErase.Size = New System.Drawing.Size(87, 23)
        Me.btnAmpUpdateErase.TabIndex = 40
        Me.btnAmpUpdateErase.Text = "Erase"
        Me.btnAmpUpdateErase.UseVisualStyleBackColor = True
        '
        'btnAmpUpdateReset
        '
        Me.btnAmpUpdateReset.Enabled = False
        Me.btnAmpUpdateReset.Location = New System.Drawing.Point(10, 273)
        Me.btnAmpUpdateReset.Name = "btnAmpUpdateReset"
        Me.btnAmpUpdateReset.Size = New System.Drawing.Size(87, 23)
        Me.btnAmpUpdateReset.TabIndex = 39
        Me.btnAmpUpdateReset.Text = "Reset"
        Me.btnAmpUpdateReset.UseVisualStyleBackColor = True
        '
        'progbarAmpUpdate
        '
        Me.progbarAmpUpdate.Location = New System.Drawing.Point(103, 302)
        Me.progbarAmpUpdate.Name = "progbarAmpUpdate"
        Me.progbarAmpUpdate.Size = New System.Drawing.Size(268, 23)
        Me.progbarAmpUpdate.TabIndex = 38
        '
        'lbxAmpUpdateListbox
        '
        Me.lbxAmpUpdateListbox.FormattingEnabled = True
        Me.lbxAmpUpdateListbox.Location = New System.Drawing.Point(103, 6)
        Me.lbxAmpUpdateListbox.Name = "lbxAmpUpdateListbox"
        Me.lbxAmpUpdateListbox.Size = New System.Drawing.Size(268, 290)
        Me.lbxAmpUpdateListbox.TabIndex = 37
        '
        'btnAmpUpdateStopBootload
        '
        Me.btnAmpUpdateStopBootload.Enabled = False
        Me.btnAmpUpdateStopBootload.Location = New System.Drawing.Point(10, 302)
        Me.btnAmpUpdateStopBootload.Name = "btnAmpUpdateStopBootload"
        Me.btnAmpUpdateStopBootload.Size = New System.Drawing.Size(87, 23)
        Me.btnAmpUpdateStopBootload.TabIndex = 36
        Me.btnAmpUpdateStopBootload.Text = "Stop Bootload"
        Me.btnAmpUpdateStopBootload.UseVisualStyleBackColor = True
        '
        'btnAmpUpdateOpenHexfile
        '
        Me.btnAmpUpdateOpenHexfile.Enabled = False
        Me.btnAmpUpdateOpenHexfile.Location = New System.Drawing.Point(10, 64)
        Me.btnAmpUpdateOpenHexfile.Name = "btnAmpUpdateOpenHexfile"
        Me.btnAmpUpdateOpenHexfile.Size = New System.Drawing.Size(87, 23)
        Me.btnAmpUpdateOpenHexfile.TabIndex = 35
        Me.btnAmpUpdateOpenHexfile.Text = "Open Hexfile"
        Me.btnAmpUpdateOpenHexfile.UseVisualStyleBackColor = True
        '
        'btnAmpBootload
        '
        Me.btnAmpBootload.Location = New System.Drawing.Point(10, 6)
        Me.btnAmpBootload.Name = "btnAmpBootload"
        Me.btnAmpBootload.Size = New System.Drawing.Size(87, 23)
        Me.btnAmpBootload.TabIndex = 34
        Me.btnAmpBootload.Text = "Start Bootload"
        Me.btnAmpBootload.UseVisualStyleBackColor = True
        '
        'tabSignalGen
        '
        Me.tabSignalGen.Controls.Add(Me.tcSigMode)
        Me.tabSignalGen.Controls.Add(Me.GroupBox1)
        Me.tabSignalGen.Location = New System.Drawing.Point(4, 22)
        Me.tabSignalGen.Name = "tabSignalGen"
        Me.tabSignalGen.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSignalGen.Size = New System.Drawing.Size(401, 480)
        Me.tabSignalGen.TabIndex = 1
        Me.tabSignalGen.Text = "Signal Gen"
        Me.tabSignalGen.UseVisualStyleBackColor = True
        '
        'tcSigMode
        '
        Me.tcSigMode.Controls.Add(Me.tabSigManual)
        Me.tcSigMode.Controls.Add(Me.tabSigAuto)
        Me.tcSigMode.Location = New System.Drawing.Point(6, 112)
        Me.tcSigMode.Name = "tcSigMode"
        Me.tcSigMode.SelectedIndex = 0
        Me.tcSigMode.Size = New System.Drawing.Size(385, 340)
        Me.tcSigMode.TabIndex = 10
        '
        'tabSigManual
        '
        Me.tabSigManual.Controls.Add(Me.GroupBox3)
        Me.tabSigManual.Controls.Add(Me.GroupBox4)
        Me.tabSigManual.Location = New System.Drawing.Point(4, 22)
        Me.tabSigManual.Name = "tabSigManual"
        Me.tabSigManual.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSigManual.Size = New System.Drawing.Size(377, 314)
        Me.tabSigManual.TabIndex = 0
        Me.tabSigManual.Text = "Manual"
        Me.tabSigManual.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.AutoSize = True
        Me.GroupBox3.Controls.Add(Me.btnSigSendCustom1)
        Me.GroupBox3.Controls.Add(Me.tbxSigSendCustom1)
        Me.GroupBox3.Controls.Add(Me.btnSigSendCustom2)
        Me.GroupBox3.Controls.Add(Me.tbxSigSendCustom2)
        Me.GroupBox3.Controls.Add(Me.cbxSigWaitSRQ)
        Me.GroupBox3.Controls.Add(Me.btnSigRegisters)
        Me.GroupBox3.Controls.Add(Me.btnSigSetCommands)
        Me.GroupBox3.Controls.Add(Me.btnSigAmplitude)
        Me.GroupBox3.Controls.Add(Me.btnSigReset)
        Me.GroupBox3.Controls.Add(Me.btnSigInit)
        Me.GroupBox3.Controls.Add(Me.btnSigParPoll)
        Me.GroupBox3.Controls.Add(Me.btnSigSerPoll)
        Me.GroupBox3.Controls.Add(Me.btnSigFreq)
        Me.GroupBox3.Controls.Add(Me.btnSigIdentify)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(365, 231)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Commands"
        '
        'btnSigSendCustom1
        '
        Me.btnSigSendCustom1.Location = New System.Drawing.Point(284, 160)
        Me.btnSigSendCustom1.Name = "btnSigSendCustom1"
        Me.btnSigSendCustom1.Size = New System.Drawing.Size(75, 23)
        Me.btnSigSendCustom1.TabIndex = 19
        Me.btnSigSendCustom1.Text = "Send"
        Me.btnSigSendCustom1.UseVisualStyleBackColor = True
        '
        'tbxSigSendCustom1
        '
        Me.tbxSigSendCustom1.Location = New System.Drawing.Point(9, 164)
        Me.tbxSigSendCustom1.Name = "tbxSigSendCustom1"
        Me.tbxSigSendCustom1.Size = New System.Drawing.Size(271, 20)
        Me.tbxSigSendCustom1.TabIndex = 18
        '
        'btnSigSendCustom2
        '
        Me.btnSigSendCustom2.Location = New System.Drawing.Point(284, 189)
        Me.btnSigSendCustom2.Name = "btnSigSendCustom2"
        Me.btnSigSendCustom2.Size = New System.Drawing.Size(75, 23)
        Me.btnSigSendCustom2.TabIndex = 17
        Me.btnSigSendCustom2.Text = "Send"
        Me.btnSigSendCustom2.UseVisualStyleBackColor = True
        '
        'tbxSigSendCustom2
        '
        Me.tbxSigSendCustom2.Location = New System.Drawing.Point(7, 191)
        Me.tbxSigSendCustom2.Name = "tbxSigSendCustom2"
        Me.tbxSigSendCustom2.Size = New System.Drawing.Size(271, 20)
        Me.tbxSigSendCustom2.TabIndex = 16
        '
        'cbxSigWaitSRQ
        '
        Me.cbxSigWaitSRQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSigWaitSRQ.AutoSize = True
        Me.cbxSigWaitSRQ.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxSigWaitSRQ.Location = New System.Drawing.Point(191, 77)
        Me.cbxSigWaitSRQ.Name = "cbxSigWaitSRQ"
        Me.cbxSigWaitSRQ.Size = New System.Drawing.Size(89, 17)
        Me.cbxSigWaitSRQ.TabIndex = 15
        Me.cbxSigWaitSRQ.Text = "Wait for SRQ"
        Me.cbxSigWaitSRQ.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxSigWaitSRQ.UseVisualStyleBackColor = True
        '
        'btnSigRegisters
        '
        Me.btnSigRegisters.Location = New System.Drawing.Point(6, 77)
        Me.btnSigRegisters.Name = "btnSigRegisters"
        Me.btnSigRegisters.Size = New System.Drawing.Size(75, 23)
        Me.btnSigRegisters.TabIndex = 8
        Me.btnSigRegisters.Text = "Registers"
        Me.btnSigRegisters.UseVisualStyleBackColor = True
        '
        'btnSigSetCommands
        '
        Me.btnSigSetCommands.Location = New System.Drawing.Point(156, 100)
        Me.btnSigSetCommands.Name = "btnSigSetCommands"
        Me.btnSigSetCommands.Size = New System.Drawing.Size(122, 23)
        Me.btnSigSetCommands.TabIndex = 14
        Me.btnSigSetCommands.Text = "Set Commands"
        Me.btnSigSetCommands.UseVisualStyleBackColor = True
        '
        'btnSigAmplitude
        '
        Me.btnSigAmplitude.Location = New System.Drawing.Point(205, 49)
        Me.btnSigAmplitude.Name = "btnSigAmplitude"
        Me.btnSigAmplitude.Size = New System.Drawing.Size(75, 23)
        Me.btnSigAmplitude.TabIndex = 13
        Me.btnSigAmplitude.Text = "Amplitude"
        Me.btnSigAmplitude.UseVisualStyleBackColor = True
        '
        'btnSigReset
        '
        Me.btnSigReset.Location = New System.Drawing.Point(124, 18)
        Me.btnSigReset.Name = "btnSigReset"
        Me.btnSigReset.Size = New System.Drawing.Size(75, 23)
        Me.btnSigReset.TabIndex = 12
        Me.btnSigReset.Text = "Reset"
        Me.btnSigReset.UseVisualStyleBackColor = True
        '
        'btnSigInit
        '
        Me.btnSigInit.Location = New System.Drawing.Point(205, 19)
        Me.btnSigInit.Name = "btnSigInit"
        Me.btnSigInit.Size = New System.Drawing.Size(75, 23)
        Me.btnSigInit.TabIndex = 11
        Me.btnSigInit.Text = "Init"
        Me.btnSigInit.UseVisualStyleBackColor = True
        '
        'btnSigParPoll
        '
        Me.btnSigParPoll.Location = New System.Drawing.Point(6, 135)
        Me.btnSigParPoll.Name = "btnSigParPoll"
        Me.btnSigParPoll.Size = New System.Drawing.Size(75, 23)
        Me.btnSigParPoll.TabIndex = 10
        Me.btnSigParPoll.Text = "Parallel Poll"
        Me.btnSigParPoll.UseVisualStyleBackColor = True
        '
        'btnSigSerPoll
        '
        Me.btnSigSerPoll.Location = New System.Drawing.Point(6, 106)
        Me.btnSigSerPoll.Name = "btnSigSerPoll"
        Me.btnSigSerPoll.Size = New System.Drawing.Size(75, 23)
        Me.btnSigSerPoll.TabIndex = 9
        Me.btnSigSerPoll.Text = "Serial Poll"
        Me.btnSigSerPoll.UseVisualStyleBackColor = True
        '
        'btnSigFreq
        '
        Me.btnSigFreq.Location = New System.Drawing.Point(124, 49)
        Me.btnSigFreq.Name = "btnSigFreq"
        Me.btnSigFreq.Size = New System.Drawing.Size(75, 23)
        Me.btnSigFreq.TabIndex = 5
        Me.btnSigFreq.Text = "Frequency"
        Me.btnSigFreq.UseVisualStyleBackColor = True
        '
        'btnSigIdentify
        '
        Me.btnSigIdentify.Location = New System.Drawing.Point(6, 19)
        Me.btnSigIdentify.Name = "btnSigIdentify"
        Me.btnSigIdentify.Size = New System.Drawing.Size(75, 23)
        Me.btnSigIdentify.TabIndex = 0
        Me.btnSigIdentify.Text = "IDeNtify"
        Me.btnSigIdentify.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.tbxSigResponse)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 258)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(368, 50)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Response"
        '
        'tbxSigResponse
        '
        Me.tbxSigResponse.Location = New System.Drawing.Point(7, 19)
        Me.tbxSigResponse.Name = "tbxSigResponse"
        Me.tbxSigResponse.Size = New System.Drawing.Size(355, 20)
        Me.tbxSigResponse.TabIndex = 2
        '
        'tabSigAuto
        '
        Me.tabSigAuto.Controls.Add(Me.Button18)
        Me.tabSigAuto.Controls.Add(Me.TextBox7)
        Me.tabSigAuto.Controls.Add(Me.Label21)
        Me.tabSigAuto.Controls.Add(Me.CheckBox2)
        Me.tabSigAuto.Controls.Add(Me.Label22)
        Me.tabSigAuto.Controls.Add(Me.CheckBox3)
        Me.tabSigAuto.Controls.Add(Me.Label23)
        Me.tabSigAuto.Controls.Add(Me.CheckBox4)
        Me.tabSigAuto.Controls.Add(Me.Label24)
        Me.tabSigAuto.Controls.Add(Me.TextBox8)
        Me.tabSigAuto.Controls.Add(Me.Label25)
        Me.tabSigAuto.Controls.Add(Me.Label26)
        Me.tabSigAuto.Controls.Add(Me.Label27)
        Me.tabSigAuto.Controls.Add(Me.NumericUpDown1)
        Me.tabSigAuto.Controls.Add(Me.TextBox9)
        Me.tabSigAuto.Controls.Add(Me.Label28)
        Me.tabSigAuto.Controls.Add(Me.TextBox10)
        Me.tabSigAuto.Controls.Add(Me.Label29)
        Me.tabSigAuto.Controls.Add(Me.TextBox11)
        Me.tabSigAuto.Controls.Add(Me.Label30)
        Me.tabSigAuto.Controls.Add(Me.TextBox12)
        Me.tabSigAuto.Controls.Add(Me.Label31)
        Me.tabSigAuto.Controls.Add(Me.Label32)
        Me.tabSigAuto.Controls.Add(Me.TextBox13)
        Me.tabSigAuto.Location = New System.Drawing.Point(4, 22)
        Me.tabSigAuto.Name = "tabSigAuto"
        Me.tabSigAuto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSigAuto.Size = New System.Drawing.Size(377, 314)
        Me.tabSigAuto.TabIndex = 1
        Me.tabSigAuto.Text = "Auto"
        Me.tabSigAuto.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(254, 96)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(75, 23)
        Me.Button18.TabIndex = 25
        Me.Button18.Text = "Standby"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(84, 136)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(152, 20)
        Me.TextBox7.TabIndex = 24
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(11, 139)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(67, 13)
        Me.Label21.TabIndex = 23
        Me.Label21.Text = "Temperature"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox2.Location = New System.Drawing.Point(309, 35)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox2.TabIndex = 22
        Me.CheckBox2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(251, 35)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(45, 13)
        Me.Label22.TabIndex = 21
        Me.Label22.Text = "Operate"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox3.Location = New System.Drawing.Point(309, 76)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox3.TabIndex = 20
        Me.CheckBox3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(251, 56)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(30, 13)
        Me.Label23.TabIndex = 19
        Me.Label23.Text = "Fault"
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox4.Location = New System.Drawing.Point(309, 56)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox4.TabIndex = 18
        Me.CheckBox4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(11, 211)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(53, 13)
        Me.Label24.TabIndex = 17
        Me.Label24.Text = "Serial Poll"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(69, 208)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(237, 20)
        Me.TextBox8.TabIndex = 9
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(251, 77)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(48, 13)
        Me.Label25.TabIndex = 15
        Me.Label25.Text = "Interlock"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(268, 253)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(63, 13)
        Me.Label26.TabIndex = 14
        Me.Label26.Text = "milliseconds"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(11, 253)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(68, 13)
        Me.Label27.TabIndex = 13
        Me.Label27.Text = "Update Rate"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown1.Location = New System.Drawing.Point(142, 251)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(120, 20)
        Me.NumericUpDown1.TabIndex = 12
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(84, 58)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(152, 20)
        Me.TextBox9.TabIndex = 9
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(11, 61)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(53, 13)
        Me.Label28.TabIndex = 8
        Me.Label28.Text = "Reflected"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(84, 32)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(152, 20)
        Me.TextBox10.TabIndex = 7
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(11, 35)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(37, 13)
        Me.Label29.TabIndex = 6
        Me.Label29.Text = "Power"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(84, 110)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(152, 20)
        Me.TextBox11.TabIndex = 5
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(11, 113)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(46, 13)
        Me.Label30.TabIndex = 4
        Me.Label30.Text = "Runtime"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(84, 84)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(152, 20)
        Me.TextBox12.TabIndex = 3
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(11, 87)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(40, 13)
        Me.Label31.TabIndex = 2
        Me.Label31.Text = "Uptime"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(11, 9)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(41, 13)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "Identify"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(69, 6)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(262, 20)
        Me.TextBox13.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSigScan)
        Me.GroupBox1.Controls.Add(Me.lbxSigDevice)
        Me.GroupBox1.Controls.Add(Me.tbxSigStatus)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.btnSigSDC)
        Me.GroupBox1.Controls.Add(Me.btnSigIFC)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(385, 100)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Interface"
        '
        'btnSigScan
        '
        Me.btnSigScan.Location = New System.Drawing.Point(7, 36)
        Me.btnSigScan.Name = "btnSigScan"
        Me.btnSigScan.Size = New System.Drawing.Size(75, 23)
        Me.btnSigScan.TabIndex = 19
        Me.btnSigScan.Text = "Scan"
        Me.btnSigScan.UseVisualStyleBackColor = True
        '
        'lbxSigDevice
        '
        Me.lbxSigDevice.FormattingEnabled = True
        Me.lbxSigDevice.Location = New System.Drawing.Point(88, 15)
        Me.lbxSigDevice.Name = "lbxSigDevice"
        Me.lbxSigDevice.Size = New System.Drawing.Size(188, 43)
        Me.lbxSigDevice.TabIndex = 18
        '
        'tbxSigStatus
        '
        Me.tbxSigStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxSigStatus.Location = New System.Drawing.Point(6, 72)
        Me.tbxSigStatus.Name = "tbxSigStatus"
        Me.tbxSigStatus.Size = New System.Drawing.Size(369, 17)
        Me.tbxSigStatus.TabIndex = 17
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(11, 19)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(41, 13)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Device"
        '
        'btnSigSDC
        '
        Me.btnSigSDC.Location = New System.Drawing.Point(282, 43)
        Me.btnSigSDC.Name = "btnSigSDC"
        Me.btnSigSDC.Size = New System.Drawing.Size(94, 23)
        Me.btnSigSDC.TabIndex = 6
        Me.btnSigSDC.Text = "Device Clear"
        Me.btnSigSDC.UseVisualStyleBackColor = True
        '
        'btnSigIFC
        '
        Me.btnSigIFC.Location = New System.Drawing.Point(282, 14)
        Me.btnSigIFC.Name = "btnSigIFC"
        Me.btnSigIFC.Size = New System.Drawing.Size(93, 23)
        Me.btnSigIFC.TabIndex = 5
        Me.btnSigIFC.Text = "Interface Clear"
        Me.btnSigIFC.UseVisualStyleBackColor = True
        '
        'tabPowerMeter
        '
        Me.tabPowerMeter.Controls.Add(Me.tcMeterMode)
        Me.tabPowerMeter.Controls.Add(Me.GroupBox2)
        Me.tabPowerMeter.Location = New System.Drawing.Point(4, 22)
        Me.tabPowerMeter.Name = "tabPowerMeter"
        Me.tabPowerMeter.Size = New System.Drawing.Size(401, 480)
        Me.tabPowerMeter.TabIndex = 2
        Me.tabPowerMeter.Text = "Power Meter"
        Me.tabPowerMeter.UseVisualStyleBackColor = True
        '
        'tcMeterMode
        '
        Me.tcMeterMode.Controls.Add(Me.tcMeterManual)
        Me.tcMeterMode.Controls.Add(Me.tcMeterAuto)
        Me.tcMeterMode.Controls.Add(Me.tcMeterLogging)
        Me.tcMeterMode.Controls.Add(Me.tcMeterScript)
        Me.tcMeterMode.Location = New System.Drawing.Point(6, 112)
        Me.tcMeterMode.Name = "tcMeterMode"
        Me.tcMeterMode.SelectedIndex = 0
        Me.tcMeterMode.Size = New System.Drawing.Size(385, 340)
        Me.tcMeterMode.TabIndex = 9
        '
        'tcMeterManual
        '
        Me.tcMeterManual.Controls.Add(Me.gbxCommands)
        Me.tcMeterManual.Controls.Add(Me.gbxResponse)
        Me.tcMeterManual.Location = New System.Drawing.Point(4, 22)
        Me.tcMeterManual.Name = "tcMeterManual"
        Me.tcMeterManual.Padding = New System.Windows.Forms.Padding(3)
        Me.tcMeterManual.Size = New System.Drawing.Size(377, 314)
        Me.tcMeterManual.TabIndex = 0
        Me.tcMeterManual.Text = "Manual"
        Me.tcMeterManual.UseVisualStyleBackColor = True
        '
        'gbxCommands
        '
        Me.gbxCommands.AutoSize = True
        Me.gbxCommands.Controls.Add(Me.btnMeterCheck)
        Me.gbxCommands.Controls.Add(Me.btnMeterCustomSend1)
        Me.gbxCommands.Controls.Add(Me.tbxMeterCustomSend1)
        Me.gbxCommands.Controls.Add(Me.btnMeterCustomSend2)
        Me.gbxCommands.Controls.Add(Me.tbxMeterCustomSend2)
        Me.gbxCommands.Controls.Add(Me.cbxMeterWaitSRQ)
        Me.gbxCommands.Controls.Add(Me.btnMeterRegisters)
        Me.gbxCommands.Controls.Add(Me.btnMeterSetCommands)
        Me.gbxCommands.Controls.Add(Me.btnMeterMeasureB)
        Me.gbxCommands.Controls.Add(Me.btnMeterReset)
        Me.gbxCommands.Controls.Add(Me.btnMeterInit)
        Me.gbxCommands.Controls.Add(Me.btnMeterParPoll)
        Me.gbxCommands.Controls.Add(Me.btnMeterSerPoll)
        Me.gbxCommands.Controls.Add(Me.btnMeterMeasureA)
        Me.gbxCommands.Controls.Add(Me.btnMeterIdentify)
        Me.gbxCommands.Location = New System.Drawing.Point(6, 6)
        Me.gbxCommands.Name = "gbxCommands"
        Me.gbxCommands.Size = New System.Drawing.Size(365, 231)
        Me.gbxCommands.TabIndex = 1
        Me.gbxCommands.TabStop = False
        Me.gbxCommands.Text = "Commands"
        '
        'btnMeterCheck
        '
        Me.btnMeterCheck.Location = New System.Drawing.Point(284, 131)
        Me.btnMeterCheck.Name = "btnMeterCheck"
        Me.btnMeterCheck.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterCheck.TabIndex = 20
        Me.btnMeterCheck.Text = "Check"
        Me.btnMeterCheck.UseVisualStyleBackColor = True
        '
        'btnMeterCustomSend1
        '
        Me.btnMeterCustomSend1.Location = New System.Drawing.Point(284, 160)
        Me.btnMeterCustomSend1.Name = "btnMeterCustomSend1"
        Me.btnMeterCustomSend1.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterCustomSend1.TabIndex = 19
        Me.btnMeterCustomSend1.Text = "Send"
        Me.btnMeterCustomSend1.UseVisualStyleBackColor = True
        '
        'tbxMeterCustomSend1
        '
        Me.tbxMeterCustomSend1.Location = New System.Drawing.Point(9, 164)
        Me.tbxMeterCustomSend1.Name = "tbxMeterCustomSend1"
        Me.tbxMeterCustomSend1.Size = New System.Drawing.Size(271, 20)
        Me.tbxMeterCustomSend1.TabIndex = 18
        '
        'btnMeterCustomSend2
        '
        Me.btnMeterCustomSend2.Location = New System.Drawing.Point(284, 189)
        Me.btnMeterCustomSend2.Name = "btnMeterCustomSend2"
        Me.btnMeterCustomSend2.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterCustomSend2.TabIndex = 17
        Me.btnMeterCustomSend2.Text = "Send"
        Me.btnMeterCustomSend2.UseVisualStyleBackColor = True
        '
        'tbxMeterCustomSend2
        '
        Me.tbxMeterCustomSend2.Location = New System.Drawing.Point(7, 191)
        Me.tbxMeterCustomSend2.Name = "tbxMeterCustomSend2"
        Me.tbxMeterCustomSend2.Size = New System.Drawing.Size(271, 20)
        Me.tbxMeterCustomSend2.TabIndex = 16
        '
        'cbxMeterWaitSRQ
        '
        Me.cbxMeterWaitSRQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxMeterWaitSRQ.AutoSize = True
        Me.cbxMeterWaitSRQ.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxMeterWaitSRQ.Location = New System.Drawing.Point(191, 77)
        Me.cbxMeterWaitSRQ.Name = "cbxMeterWaitSRQ"
        Me.cbxMeterWaitSRQ.Size = New System.Drawing.Size(89, 17)
        Me.cbxMeterWaitSRQ.TabIndex = 15
        Me.cbxMeterWaitSRQ.Text = "Wait for SRQ"
        Me.cbxMeterWaitSRQ.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxMeterWaitSRQ.UseVisualStyleBackColor = True
        '
        'btnMeterRegisters
        '
        Me.btnMeterRegisters.Location = New System.Drawing.Point(6, 77)
        Me.btnMeterRegisters.Name = "btnMeterRegisters"
        Me.btnMeterRegisters.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterRegisters.TabIndex = 8
        Me.btnMeterRegisters.Text = "Registers"
        Me.btnMeterRegisters.UseVisualStyleBackColor = True
        '
        'btnMeterSetCommands
        '
        Me.btnMeterSetCommands.Location = New System.Drawing.Point(156, 100)
        Me.btnMeterSetCommands.Name = "btnMeterSetCommands"
        Me.btnMeterSetCommands.Size = New System.Drawing.Size(122, 23)
        Me.btnMeterSetCommands.TabIndex = 14
        Me.btnMeterSetCommands.Text = "Set Commands"
        Me.btnMeterSetCommands.UseVisualStyleBackColor = True
        '
        'btnMeterMeasureB
        '
        Me.btnMeterMeasureB.Location = New System.Drawing.Point(205, 49)
        Me.btnMeterMeasureB.Name = "btnMeterMeasureB"
        Me.btnMeterMeasureB.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterMeasureB.TabIndex = 13
        Me.btnMeterMeasureB.Text = "Mesure B"
        Me.btnMeterMeasureB.UseVisualStyleBackColor = True
        '
        'btnMeterReset
        '
        Me.btnMeterReset.Location = New System.Drawing.Point(124, 18)
        Me.btnMeterReset.Name = "btnMeterReset"
        Me.btnMeterReset.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterReset.TabIndex = 12
        Me.btnMeterReset.Text = "Reset"
        Me.btnMeterReset.UseVisualStyleBackColor = True
        '
        'btnMeterInit
        '
        Me.btnMeterInit.Location = New System.Drawing.Point(205, 19)
        Me.btnMeterInit.Name = "btnMeterInit"
        Me.btnMeterInit.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterInit.TabIndex = 11
        Me.btnMeterInit.Text = "Init"
        Me.btnMeterInit.UseVisualStyleBackColor = True
        '
        'btnMeterParPoll
        '
        Me.btnMeterParPoll.Location = New System.Drawing.Point(6, 135)
        Me.btnMeterParPoll.Name = "btnMeterParPoll"
        Me.btnMeterParPoll.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterParPoll.TabIndex = 10
        Me.btnMeterParPoll.Text = "Parallel Poll"
        Me.btnMeterParPoll.UseVisualStyleBackColor = True
        '
        'btnMeterSerPoll
        '
        Me.btnMeterSerPoll.Location = New System.Drawing.Point(6, 106)
        Me.btnMeterSerPoll.Name = "btnMeterSerPoll"
        Me.btnMeterSerPoll.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterSerPoll.TabIndex = 9
        Me.btnMeterSerPoll.Text = "Serial Poll"
        Me.btnMeterSerPoll.UseVisualStyleBackColor = True
        '
        'btnMeterMeasureA
        '
        Me.btnMeterMeasureA.Location = New System.Drawing.Point(124, 49)
        Me.btnMeterMeasureA.Name = "btnMeterMeasureA"
        Me.btnMeterMeasureA.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterMeasureA.TabIndex = 5
        Me.btnMeterMeasureA.Text = "Mesure A"
        Me.btnMeterMeasureA.UseVisualStyleBackColor = True
        '
        'btnMeterIdentify
        '
        Me.btnMeterIdentify.Location = New System.Drawing.Point(6, 19)
        Me.btnMeterIdentify.Name = "btnMeterIdentify"
        Me.btnMeterIdentify.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterIdentify.TabIndex = 0
        Me.btnMeterIdentify.Text = "IDeNtify"
        Me.btnMeterIdentify.UseVisualStyleBackColor = True
        '
        'gbxResponse
        '
        Me.gbxResponse.Controls.Add(Me.tbxMeterResponse)
        Me.gbxResponse.Location = New System.Drawing.Point(6, 258)
        Me.gbxResponse.Name = "gbxResponse"
        Me.gbxResponse.Size = New System.Drawing.Size(368, 50)
        Me.gbxResponse.TabIndex = 7
        Me.gbxResponse.TabStop = False
        Me.gbxResponse.Text = "Response"
        '
        'tbxMeterResponse
        '
        Me.tbxMeterResponse.Location = New System.Drawing.Point(7, 19)
        Me.tbxMeterResponse.Name = "tbxMeterResponse"
        Me.tbxMeterResponse.Size = New System.Drawing.Size(355, 20)
        Me.tbxMeterResponse.TabIndex = 2
        '
        'tcMeterAuto
        '
        Me.tcMeterAuto.Controls.Add(Me.btnStandby)
        Me.tcMeterAuto.Controls.Add(Me.tbxTemp)
        Me.tcMeterAuto.Controls.Add(Me.Label13)
        Me.tcMeterAuto.Controls.Add(Me.cbxOperate)
        Me.tcMeterAuto.Controls.Add(Me.Label8)
        Me.tcMeterAuto.Controls.Add(Me.cbxInterlock)
        Me.tcMeterAuto.Controls.Add(Me.Label2)
        Me.tcMeterAuto.Controls.Add(Me.cbxFault)
        Me.tcMeterAuto.Controls.Add(Me.Label12)
        Me.tcMeterAuto.Controls.Add(Me.tbxServiceRq)
        Me.tcMeterAuto.Controls.Add(Me.Label11)
        Me.tcMeterAuto.Controls.Add(Me.Label10)
        Me.tcMeterAuto.Controls.Add(Me.Label9)
        Me.tcMeterAuto.Controls.Add(Me.nudUpdateRate)
        Me.tcMeterAuto.Controls.Add(Me.tbxReflected)
        Me.tcMeterAuto.Controls.Add(Me.Label7)
        Me.tcMeterAuto.Controls.Add(Me.tbxPower)
        Me.tcMeterAuto.Controls.Add(Me.Label6)
        Me.tcMeterAuto.Controls.Add(Me.tbxRuntime)
        Me.tcMeterAuto.Controls.Add(Me.Label5)
        Me.tcMeterAuto.Controls.Add(Me.tbxUptime)
        Me.tcMeterAuto.Controls.Add(Me.Label4)
        Me.tcMeterAuto.Controls.Add(Me.Label3)
        Me.tcMeterAuto.Controls.Add(Me.tbxIdentify)
        Me.tcMeterAuto.Location = New System.Drawing.Point(4, 22)
        Me.tcMeterAuto.Name = "tcMeterAuto"
        Me.tcMeterAuto.Padding = New System.Windows.Forms.Padding(3)
        Me.tcMeterAuto.Size = New System.Drawing.Size(377, 314)
        Me.tcMeterAuto.TabIndex = 1
        Me.tcMeterAuto.Text = "Auto"
        Me.tcMeterAuto.UseVisualStyleBackColor = True
        '
        'btnStandby
        '
        Me.btnStandby.Location = New System.Drawing.Point(254, 96)
        Me.btnStandby.Name = "btnStandby"
        Me.btnStandby.Size = New System.Drawing.Size(75, 23)
        Me.btnStandby.TabIndex = 25
        Me.btnStandby.Text = "Standby"
        Me.btnStandby.UseVisualStyleBackColor = True
        '
        'tbxTemp
        '
        Me.tbxTemp.Location = New System.Drawing.Point(84, 136)
        Me.tbxTemp.Name = "tbxTemp"
        Me.tbxTemp.Size = New System.Drawing.Size(152, 20)
        Me.tbxTemp.TabIndex = 24
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(11, 139)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(67, 13)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "Temperature"
        '
        'cbxOperate
        '
        Me.cbxOperate.AutoSize = True
        Me.cbxOperate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxOperate.Location = New System.Drawing.Point(309, 35)
        Me.cbxOperate.Name = "cbxOperate"
        Me.cbxOperate.Size = New System.Drawing.Size(15, 14)
        Me.cbxOperate.TabIndex = 22
        Me.cbxOperate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxOperate.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(251, 35)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Operate"
        '
        'cbxInterlock
        '
        Me.cbxInterlock.AutoSize = True
        Me.cbxInterlock.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxInterlock.Location = New System.Drawing.Point(309, 76)
        Me.cbxInterlock.Name = "cbxInterlock"
        Me.cbxInterlock.Size = New System.Drawing.Size(15, 14)
        Me.cbxInterlock.TabIndex = 20
        Me.cbxInterlock.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxInterlock.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(251, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Fault"
        '
        'cbxFault
        '
        Me.cbxFault.AutoSize = True
        Me.cbxFault.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxFault.Location = New System.Drawing.Point(309, 56)
        Me.cbxFault.Name = "cbxFault"
        Me.cbxFault.Size = New System.Drawing.Size(15, 14)
        Me.cbxFault.TabIndex = 18
        Me.cbxFault.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxFault.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 211)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 13)
        Me.Label12.TabIndex = 17
        Me.Label12.Text = "Serial Poll"
        '
        'tbxServiceRq
        '
        Me.tbxServiceRq.Location = New System.Drawing.Point(69, 208)
        Me.tbxServiceRq.Name = "tbxServiceRq"
        Me.tbxServiceRq.Size = New System.Drawing.Size(237, 20)
        Me.tbxServiceRq.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(251, 77)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Interlock"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(268, 253)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(63, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "milliseconds"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(11, 253)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(68, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Update Rate"
        '
        'nudUpdateRate
        '
        Me.nudUpdateRate.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudUpdateRate.Location = New System.Drawing.Point(142, 251)
        Me.nudUpdateRate.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudUpdateRate.Name = "nudUpdateRate"
        Me.nudUpdateRate.Size = New System.Drawing.Size(120, 20)
        Me.nudUpdateRate.TabIndex = 12
        '
        'tbxReflected
        '
        Me.tbxReflected.Location = New System.Drawing.Point(84, 58)
        Me.tbxReflected.Name = "tbxReflected"
        Me.tbxReflected.Size = New System.Drawing.Size(152, 20)
        Me.tbxReflected.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Reflected"
        '
        'tbxPower
        '
        Me.tbxPower.Location = New System.Drawing.Point(84, 32)
        Me.tbxPower.Name = "tbxPower"
        Me.tbxPower.Size = New System.Drawing.Size(152, 20)
        Me.tbxPower.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Power"
        '
        'tbxRuntime
        '
        Me.tbxRuntime.Location = New System.Drawing.Point(84, 110)
        Me.tbxRuntime.Name = "tbxRuntime"
        Me.tbxRuntime.Size = New System.Drawing.Size(152, 20)
        Me.tbxRuntime.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 113)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Runtime"
        '
        'tbxUptime
        '
        Me.tbxUptime.Location = New System.Drawing.Point(84, 84)
        Me.tbxUptime.Name = "tbxUptime"
        Me.tbxUptime.Size = New System.Drawing.Size(152, 20)
        Me.tbxUptime.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Uptime"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Identify"
        '
        'tbxIdentify
        '
        Me.tbxIdentify.Location = New System.Drawing.Point(69, 6)
        Me.tbxIdentify.Name = "tbxIdentify"
        Me.tbxIdentify.Size = New System.Drawing.Size(262, 20)
        Me.tbxIdentify.TabIndex = 0
        '
        'tcMeterLogging
        '
        Me.tcMeterLogging.Controls.Add(Me.btnMeterLogBrowse)
        Me.tcMeterLogging.Controls.Add(Me.btnMeterLogClear)
        Me.tcMeterLogging.Controls.Add(Me.tbxMeterLogDisplay)
        Me.tcMeterLogging.Controls.Add(Me.btnMeterLogStop)
        Me.tcMeterLogging.Controls.Add(Me.btnMeterLogStart)
        Me.tcMeterLogging.Controls.Add(Me.Label16)
        Me.tcMeterLogging.Controls.Add(Me.tbxMeterLogfile)
        Me.tcMeterLogging.Controls.Add(Me.Label15)
        Me.tcMeterLogging.Controls.Add(Me.Label14)
        Me.tcMeterLogging.Controls.Add(Me.nudMeterLogRate)
        Me.tcMeterLogging.Location = New System.Drawing.Point(4, 22)
        Me.tcMeterLogging.Name = "tcMeterLogging"
        Me.tcMeterLogging.Padding = New System.Windows.Forms.Padding(3)
        Me.tcMeterLogging.Size = New System.Drawing.Size(377, 314)
        Me.tcMeterLogging.TabIndex = 2
        Me.tcMeterLogging.Text = "Logging"
        Me.tcMeterLogging.UseVisualStyleBackColor = True
        '
        'btnMeterLogBrowse
        '
        Me.btnMeterLogBrowse.Location = New System.Drawing.Point(307, 32)
        Me.btnMeterLogBrowse.Name = "btnMeterLogBrowse"
        Me.btnMeterLogBrowse.Size = New System.Drawing.Size(64, 23)
        Me.btnMeterLogBrowse.TabIndex = 22
        Me.btnMeterLogBrowse.Text = "Browse"
        Me.btnMeterLogBrowse.UseVisualStyleBackColor = True
        '
        'btnMeterLogClear
        '
        Me.btnMeterLogClear.Location = New System.Drawing.Point(10, 278)
        Me.btnMeterLogClear.Name = "btnMeterLogClear"
        Me.btnMeterLogClear.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterLogClear.TabIndex = 21
        Me.btnMeterLogClear.Text = "Clear"
        Me.btnMeterLogClear.UseVisualStyleBackColor = True
        '
        'tbxMeterLogDisplay
        '
        Me.tbxMeterLogDisplay.Location = New System.Drawing.Point(13, 58)
        Me.tbxMeterLogDisplay.Multiline = True
        Me.tbxMeterLogDisplay.Name = "tbxMeterLogDisplay"
        Me.tbxMeterLogDisplay.Size = New System.Drawing.Size(358, 214)
        Me.tbxMeterLogDisplay.TabIndex = 20
        '
        'btnMeterLogStop
        '
        Me.btnMeterLogStop.Enabled = False
        Me.btnMeterLogStop.Location = New System.Drawing.Point(296, 278)
        Me.btnMeterLogStop.Name = "btnMeterLogStop"
        Me.btnMeterLogStop.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterLogStop.TabIndex = 19
        Me.btnMeterLogStop.Text = "Stop"
        Me.btnMeterLogStop.UseVisualStyleBackColor = True
        '
        'btnMeterLogStart
        '
        Me.btnMeterLogStart.Location = New System.Drawing.Point(215, 278)
        Me.btnMeterLogStart.Name = "btnMeterLogStart"
        Me.btnMeterLogStart.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterLogStart.TabIndex = 18
        Me.btnMeterLogStart.Text = "Start"
        Me.btnMeterLogStart.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 35)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 13)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "Log File"
        '
        'tbxMeterLogfile
        '
        Me.tbxMeterLogfile.Location = New System.Drawing.Point(60, 32)
        Me.tbxMeterLogfile.Name = "tbxMeterLogfile"
        Me.tbxMeterLogfile.Size = New System.Drawing.Size(241, 20)
        Me.tbxMeterLogfile.TabIndex = 16
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(324, 13)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(47, 13)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "seconds"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 13)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Update Rate"
        '
        'nudMeterLogRate
        '
        Me.nudMeterLogRate.Location = New System.Drawing.Point(198, 6)
        Me.nudMeterLogRate.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudMeterLogRate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMeterLogRate.Name = "nudMeterLogRate"
        Me.nudMeterLogRate.Size = New System.Drawing.Size(120, 20)
        Me.nudMeterLogRate.TabIndex = 13
        Me.nudMeterLogRate.ThousandsSeparator = True
        Me.nudMeterLogRate.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'tcMeterScript
        '
        Me.tcMeterScript.Controls.Add(Me.btnScriptEdit)
        Me.tcMeterScript.Controls.Add(Me.btnScriptAbort)
        Me.tcMeterScript.Controls.Add(Me.btnScriptExec)
        Me.tcMeterScript.Controls.Add(Me.btnScriptClear)
        Me.tcMeterScript.Controls.Add(Me.TextBox1)
        Me.tcMeterScript.Controls.Add(Me.tbxScriptFile)
        Me.tcMeterScript.Controls.Add(Me.Label18)
        Me.tcMeterScript.Controls.Add(Me.tbxScriptLog)
        Me.tcMeterScript.Controls.Add(Me.Label17)
        Me.tcMeterScript.Location = New System.Drawing.Point(4, 22)
        Me.tcMeterScript.Name = "tcMeterScript"
        Me.tcMeterScript.Size = New System.Drawing.Size(377, 314)
        Me.tcMeterScript.TabIndex = 3
        Me.tcMeterScript.Text = "Script"
        Me.tcMeterScript.UseVisualStyleBackColor = True
        '
        'btnScriptEdit
        '
        Me.btnScriptEdit.Enabled = False
        Me.btnScriptEdit.Location = New System.Drawing.Point(293, 7)
        Me.btnScriptEdit.Name = "btnScriptEdit"
        Me.btnScriptEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnScriptEdit.TabIndex = 26
        Me.btnScriptEdit.Text = "Edit"
        Me.btnScriptEdit.UseVisualStyleBackColor = True
        '
        'btnScriptAbort
        '
        Me.btnScriptAbort.Enabled = False
        Me.btnScriptAbort.Location = New System.Drawing.Point(292, 279)
        Me.btnScriptAbort.Name = "btnScriptAbort"
        Me.btnScriptAbort.Size = New System.Drawing.Size(75, 23)
        Me.btnScriptAbort.TabIndex = 25
        Me.btnScriptAbort.Text = "Abort"
        Me.btnScriptAbort.UseVisualStyleBackColor = True
        '
        'btnScriptExec
        '
        Me.btnScriptExec.Location = New System.Drawing.Point(211, 279)
        Me.btnScriptExec.Name = "btnScriptExec"
        Me.btnScriptExec.Size = New System.Drawing.Size(75, 23)
        Me.btnScriptExec.TabIndex = 24
        Me.btnScriptExec.Text = "Execute"
        Me.btnScriptExec.UseVisualStyleBackColor = True
        '
        'btnScriptClear
        '
        Me.btnScriptClear.Location = New System.Drawing.Point(10, 279)
        Me.btnScriptClear.Name = "btnScriptClear"
        Me.btnScriptClear.Size = New System.Drawing.Size(75, 23)
        Me.btnScriptClear.TabIndex = 23
        Me.btnScriptClear.Text = "Clear"
        Me.btnScriptClear.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(10, 59)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(358, 214)
        Me.TextBox1.TabIndex = 22
        '
        'tbxScriptFile
        '
        Me.tbxScriptFile.Location = New System.Drawing.Point(57, 7)
        Me.tbxScriptFile.Name = "tbxScriptFile"
        Me.tbxScriptFile.Size = New System.Drawing.Size(230, 20)
        Me.tbxScriptFile.TabIndex = 21
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(4, 10)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 13)
        Me.Label18.TabIndex = 20
        Me.Label18.Text = "Script File"
        '
        'tbxScriptLog
        '
        Me.tbxScriptLog.Location = New System.Drawing.Point(57, 33)
        Me.tbxScriptLog.Name = "tbxScriptLog"
        Me.tbxScriptLog.Size = New System.Drawing.Size(311, 20)
        Me.tbxScriptLog.TabIndex = 19
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(4, 36)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(44, 13)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Log File"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnMeterScan)
        Me.GroupBox2.Controls.Add(Me.lbxMeterDevice)
        Me.GroupBox2.Controls.Add(Me.tbxMeterStatus)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.btnMeterSDC)
        Me.GroupBox2.Controls.Add(Me.btnMeterIFC)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(381, 100)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Interface"
        '
        'btnMeterScan
        '
        Me.btnMeterScan.Location = New System.Drawing.Point(7, 36)
        Me.btnMeterScan.Name = "btnMeterScan"
        Me.btnMeterScan.Size = New System.Drawing.Size(75, 23)
        Me.btnMeterScan.TabIndex = 19
        Me.btnMeterScan.Text = "Scan"
        Me.btnMeterScan.UseVisualStyleBackColor = True
        '
        'lbxMeterDevice
        '
        Me.lbxMeterDevice.FormattingEnabled = True
        Me.lbxMeterDevice.Location = New System.Drawing.Point(88, 15)
        Me.lbxMeterDevice.Name = "lbxMeterDevice"
        Me.lbxMeterDevice.Size = New System.Drawing.Size(188, 43)
        Me.lbxMeterDevice.TabIndex = 18
        '
        'tbxMeterStatus
        '
        Me.tbxMeterStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxMeterStatus.Location = New System.Drawing.Point(6, 72)
        Me.tbxMeterStatus.Name = "tbxMeterStatus"
        Me.tbxMeterStatus.Size = New System.Drawing.Size(369, 17)
        Me.tbxMeterStatus.TabIndex = 17
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(11, 19)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(41, 13)
        Me.Label20.TabIndex = 8
        Me.Label20.Text = "Device"
        '
        'btnMeterSDC
        '
        Me.btnMeterSDC.Location = New System.Drawing.Point(282, 43)
        Me.btnMeterSDC.Name = "btnMeterSDC"
        Me.btnMeterSDC.Size = New System.Drawing.Size(93, 23)
        Me.btnMeterSDC.TabIndex = 6
        Me.btnMeterSDC.Text = "Device Clear"
        Me.btnMeterSDC.UseVisualStyleBackColor = True
        '
        'btnMeterIFC
        '
        Me.btnMeterIFC.Location = New System.Drawing.Point(282, 15)
        Me.btnMeterIFC.Name = "btnMeterIFC"
        Me.btnMeterIFC.Size = New System.Drawing.Size(93, 23)
        Me.btnMeterIFC.TabIndex = 5
        Me.btnMeterIFC.Text = "Interface Clear"
        Me.btnMeterIFC.UseVisualStyleBackColor = True
        '
        'tabTesting
        '
        Me.tabTesting.Controls.Add(Me.Label53)
        Me.tabTesting.Controls.Add(Me.Label52)
        Me.tabTesting.Controls.Add(Me.NumericUpDown7)
        Me.tabTesting.Controls.Add(Me.NumericUpDown6)
        Me.tabTesting.Controls.Add(Me.NumericUpDown5)
        Me.tabTesting.Controls.Add(Me.TextBox2)
        Me.tabTesting.Controls.Add(Me.btnTestStop)
        Me.tabTesting.Controls.Add(Me.btnTestStart)
        Me.tabTesting.Controls.Add(Me.NumericUpDown4)
        Me.tabTesting.Controls.Add(Me.Label56)
        Me.tabTesting.Controls.Add(Me.nudTestTime3)
        Me.tabTesting.Controls.Add(Me.nudTestTime2)
        Me.tabTesting.Controls.Add(Me.nudTestTime1)
        Me.tabTesting.Controls.Add(Me.Label54)
        Me.tabTesting.Controls.Add(Me.nudTestFreq3)
        Me.tabTesting.Controls.Add(Me.nudTestFreq2)
        Me.tabTesting.Controls.Add(Me.Label51)
        Me.tabTesting.Controls.Add(Me.Label50)
        Me.tabTesting.Controls.Add(Me.nudTestFreq1)
        Me.tabTesting.Location = New System.Drawing.Point(4, 22)
        Me.tabTesting.Name = "tabTesting"
        Me.tabTesting.Size = New System.Drawing.Size(401, 480)
        Me.tabTesting.TabIndex = 3
        Me.tabTesting.Text = "Testing"
        Me.tabTesting.UseVisualStyleBackColor = True
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(138, 148)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(39, 13)
        Me.Label53.TabIndex = 21
        Me.Label53.Text = "dBmW"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(14, 148)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(29, 13)
        Me.Label52.TabIndex = 20
        Me.Label52.Text = "MHz"
        '
        'NumericUpDown7
        '
        Me.NumericUpDown7.Location = New System.Drawing.Point(141, 111)
        Me.NumericUpDown7.Name = "NumericUpDown7"
        Me.NumericUpDown7.Size = New System.Drawing.Size(96, 20)
        Me.NumericUpDown7.TabIndex = 19
        '
        'NumericUpDown6
        '
        Me.NumericUpDown6.Location = New System.Drawing.Point(141, 75)
        Me.NumericUpDown6.Name = "NumericUpDown6"
        Me.NumericUpDown6.Size = New System.Drawing.Size(96, 20)
        Me.NumericUpDown6.TabIndex = 18
        '
        'NumericUpDown5
        '
        Me.NumericUpDown5.Location = New System.Drawing.Point(141, 42)
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(96, 20)
        Me.NumericUpDown5.TabIndex = 17
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(17, 189)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(352, 228)
        Me.TextBox2.TabIndex = 16
        '
        'btnTestStop
        '
        Me.btnTestStop.Location = New System.Drawing.Point(295, 423)
        Me.btnTestStop.Name = "btnTestStop"
        Me.btnTestStop.Size = New System.Drawing.Size(75, 23)
        Me.btnTestStop.TabIndex = 15
        Me.btnTestStop.Text = "Stop Test"
        Me.btnTestStop.UseVisualStyleBackColor = True
        '
        'btnTestStart
        '
        Me.btnTestStart.Location = New System.Drawing.Point(214, 423)
        Me.btnTestStart.Name = "btnTestStart"
        Me.btnTestStart.Size = New System.Drawing.Size(75, 23)
        Me.btnTestStart.TabIndex = 14
        Me.btnTestStart.Text = "Start Test"
        Me.btnTestStart.UseVisualStyleBackColor = True
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.NumericUpDown4.Location = New System.Drawing.Point(279, 150)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(91, 20)
        Me.NumericUpDown4.TabIndex = 13
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(211, 157)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(47, 13)
        Me.Label56.TabIndex = 12
        Me.Label56.Text = "Off Time"
        '
        'nudTestTime3
        '
        Me.nudTestTime3.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudTestTime3.Location = New System.Drawing.Point(279, 112)
        Me.nudTestTime3.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudTestTime3.Name = "nudTestTime3"
        Me.nudTestTime3.Size = New System.Drawing.Size(91, 20)
        Me.nudTestTime3.TabIndex = 11
        '
        'nudTestTime2
        '
        Me.nudTestTime2.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudTestTime2.Location = New System.Drawing.Point(279, 76)
        Me.nudTestTime2.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudTestTime2.Name = "nudTestTime2"
        Me.nudTestTime2.Size = New System.Drawing.Size(91, 20)
        Me.nudTestTime2.TabIndex = 10
        '
        'nudTestTime1
        '
        Me.nudTestTime1.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudTestTime1.Location = New System.Drawing.Point(279, 42)
        Me.nudTestTime1.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudTestTime1.Name = "nudTestTime1"
        Me.nudTestTime1.Size = New System.Drawing.Size(91, 20)
        Me.nudTestTime1.TabIndex = 9
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(154, 17)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(53, 13)
        Me.Label54.TabIndex = 7
        Me.Label54.Text = "Amplitude"
        '
        'nudTestFreq3
        '
        Me.nudTestFreq3.Location = New System.Drawing.Point(17, 111)
        Me.nudTestFreq3.Name = "nudTestFreq3"
        Me.nudTestFreq3.Size = New System.Drawing.Size(96, 20)
        Me.nudTestFreq3.TabIndex = 6
        '
        'nudTestFreq2
        '
        Me.nudTestFreq2.Location = New System.Drawing.Point(17, 75)
        Me.nudTestFreq2.Name = "nudTestFreq2"
        Me.nudTestFreq2.Size = New System.Drawing.Size(96, 20)
        Me.nudTestFreq2.TabIndex = 4
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(292, 17)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(30, 13)
        Me.Label51.TabIndex = 2
        Me.Label51.Text = "Time"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(14, 17)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(57, 13)
        Me.Label50.TabIndex = 1
        Me.Label50.Text = "Frequency"
        '
        'nudTestFreq1
        '
        Me.nudTestFreq1.Location = New System.Drawing.Point(17, 42)
        Me.nudTestFreq1.Name = "nudTestFreq1"
        Me.nudTestFreq1.Size = New System.Drawing.Size(96, 20)
        Me.nudTestFreq1.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(415, 514)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Text = "Amplifier Control"
        Me.gbxAmpInterface.ResumeLayout(False)
        Me.gbxAmpInterface.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.tabAmplifier.ResumeLayout(False)
        Me.tcAmpMode.ResumeLayout(False)
        Me.tabAmpPanel.ResumeLayout(False)
        Me.tabAmpPanel.PerformLayout()
        CType(Me.pbxAmpGsiPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxAmpLocalLockout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxAmpFault, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxAmpInterlock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxAmpButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxAmpDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAmpManual.ResumeLayout(False)
        Me.tabAmpManual.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.tabAmpInternal.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.gbxInternal.ResumeLayout(False)
        Me.gbxInternal.PerformLayout()
        CType(Me.nudAmpSerialNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAmpCalibrate.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.nudAmpTempLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAmpOutputLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAmpCooltime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAmpScaleFwd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAmpScaleRef, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAmpAuto.ResumeLayout(False)
        Me.tabAmpAuto.PerformLayout()
        CType(Me.pbxAmpStatusPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAmpUpdateTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAmpDebug.ResumeLayout(False)
        Me.tabAmpDebug.PerformLayout()
        Me.tabAmpUpdate.ResumeLayout(False)
        Me.tabSignalGen.ResumeLayout(False)
        Me.tcSigMode.ResumeLayout(False)
        Me.tabSigManual.ResumeLayout(False)
        Me.tabSigManual.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.tabSigAuto.ResumeLayout(False)
        Me.tabSigAuto.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabPowerMeter.ResumeLayout(False)
        Me.tcMeterMode.ResumeLayout(False)
        Me.tcMeterManual.ResumeLayout(False)
        Me.tcMeterManual.PerformLayout()
        Me.gbxCommands.ResumeLayout(False)
        Me.gbxCommands.PerformLayout()
        Me.gbxResponse.ResumeLayout(False)
        Me.gbxResponse.PerformLayout()
        Me.tcMeterAuto.ResumeLayout(False)
        Me.tcMeterAuto.PerformLayout()
        CType(Me.nudUpdateRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcMeterLogging.ResumeLayout(False)
        Me.tcMeterLogging.PerformLayout()
        CType(Me.nudMeterLogRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcMeterScript.ResumeLayout(False)
        Me.tcMeterScript.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tabTesting.ResumeLayout(False)
        Me.tabTesting.PerformLayout()
        CType(Me.NumericUpDown7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestTime3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestTime2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestTime1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestFreq3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestFreq2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTestFreq1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
