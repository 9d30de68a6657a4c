Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Xunit

''' <summary>
''' The jobs of issue 3 on the real Form1, against the amplifier stand-in of
''' stubs/with-amplifier.sh (TCP 127.0.9.1:9761 and GPIB board 0 address 1).
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' The entry the form's scan is expected to list for the TCP amplifier. Tests pass it to
    ''' WithForm as the saved board id so the form reopens it at load. It is compared whole against
    ''' list items, so any change to the reply text or the address breaks the equality checks.
    ''' </summary>
    Const Tcp As String = "TCP_127.0.9.1:9761: AmpSim,AMP100,0,1.0"

    ''' <summary>
    ''' Reads the form's private amp field by reflection, so a test can query or inspect the same
    ''' Sydelin.Amplifier the form drives; the cast throws if the field holds another type.
    ''' </summary>
    Private Shared Function Amp(f As Form1) As Sydelin.Amplifier
        Return DirectCast(GetField(f, "amp"), Sydelin.Amplifier)
    End Function

    ''' <summary>
    ''' Calls a protected Control raiser such as OnKeyPress or OnClick by name, which fires the
    ''' control's handlers without real input. A misspelt name makes GetMethod return Nothing, and
    ''' the Invoke then throws.
    ''' </summary>
    Private Shared Sub Raise(c As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub Start_PlacesWindowScansAndReopensTheLastBoard()
        ' WithForm seeds the window at 40,30 and the given board id before load, so these
        ' assertions check that load applies the saved position, scans, and selects and opens the
        ' saved board.
        WithForm(
            Sub(f)
                Assert.Equal(New Point(40, 30), f.Location)
                Assert.NotNull(Entry(f, "GPIB.0.1: AmpSim,AMP100"))
                Assert.Equal(Tcp, f.lbxAmpDevice.SelectedItem)
                Assert.Equal(Color.LightGreen, f.lbxAmpDevice.BackColor)
                Assert.True(f.btnAmpIdentify.Enabled)
                ' Only the command prefix is checked; the rest of the text may vary.
                Assert.StartsWith("STAT:QUES:ENABLE ", f.tbxMeterCustomSend2.Text)
            End Sub, Tcp)
    End Sub

    <Fact>
    Public Sub Scan_RebuildsTheList()
        WithForm(
            Sub(f)
                ' The stale entry is added by hand so the scan has to clear the list, not just
                ' append to it.
                f.lbxAmpDevice.Items.Add("stale")
                f.btnAmpScan.PerformClick()
                Assert.Null(Entry(f, "stale"))
                Assert.NotNull(Entry(f, Tcp))
                Assert.NotNull(Entry(f, "GPIB.0.1: "))
            End Sub)
    End Sub

    <Fact>
    Public Sub ChooseDevice_OpensOrShowsLastErrorAndOffersGpibClears()
        WithForm(
            Sub(f)
                ' Assigning SelectedItem runs the selection handler synchronously, so the open,
                ' the colour and the saved setting can be checked straight after.
                f.lbxAmpDevice.SelectedItem = Tcp
                Assert.Equal(Color.LightGreen, f.lbxAmpDevice.BackColor)
                Assert.True(f.btnAmpIdentify.Enabled)
                Assert.Equal(Tcp, My.MySettings.Default.AmpBoardId)
                ' The SDC and IFC clear buttons stay hidden for a TCP entry; they are expected
                ' only once a GPIB entry is chosen below.
                Assert.False(f.btnAmpSDC.Visible)

                ' Items.Add returns the new index, so this one line adds an entry that names no
                ' device and selects it. That drives the failed-open path: the error text, the
                ' disabled buttons and the default back colour.
                f.lbxAmpDevice.SelectedIndex = f.lbxAmpDevice.Items.Add("nothing here")
                Assert.Equal("Error: could not open nothing here", f.tbxAmpResponse.Text)
                Assert.False(f.btnAmpIdentify.Enabled)
                Assert.Equal(SystemColors.Control, f.lbxAmpDevice.BackColor)

                f.lbxAmpDevice.SelectedItem = Entry(f, "GPIB.0.1: ")
                Assert.True(f.btnAmpIdentify.Enabled)
                Assert.True(f.btnAmpSDC.Visible AndAlso f.btnAmpIFC.Visible AndAlso f.tbxAmpStatus.Visible)
                ' The status box fills after the selection, so WaitFor pumps messages until it
                ' reports CIC or ten seconds pass.
                Assert.True(WaitFor(Function() f.tbxAmpStatus.Text.Contains("CIC")))
                For Each b In {f.btnAmpSDC, f.btnAmpIFC}
                    ' Presetting "x" shows that each clear button overwrites the response box,
                    ' here with an empty string.
                    f.tbxAmpResponse.Text = "x"
                    b.PerformClick()
                    Assert.Equal("", f.tbxAmpResponse.Text)
                Next
                ' Reading Type after both clears confirms the GPIB device still answers.
                Assert.Equal("AMP, STD, 1", Amp(f).Type)
            End Sub)
    End Sub

    <Fact>
    Public Sub ManualTab_ButtonsShowRepliesAndChangeTheAmplifier()
        WithForm(
            Sub(f)
                ' Read once after load; the lambdas below call it at assertion time, so live
                ' values such as temperature come from a fresh query on the same object.
                Dim a = Amp(f)
                f.tcAmpMode.SelectedTab = f.tabAmpManual
                ' Each button is paired with a function giving its expected reply. Fixed strings
                ' cover values that never change during the test, and lambdas query live values
                ' through the amplifier itself.
                Dim shows As New Dictionary(Of Button, Func(Of String)) From {
                    {f.btnAmpIdentify, Function() "AmpSim,AMP100,0,1.0"}, {f.btnAmpType, Function() "AMP, STD, 1"},
                    {f.btnAmpTemp, Function() a.Temp}, {f.btnAmpSupplyA, Function() a.SupplyA},
                    {f.btnAmpSupplyB, Function() "15.0"}, {f.btnAmpSupplyC, Function() "5.0"},
                    {f.btnAmpPower, Function() a.Power}, {f.btnAmpReflected, Function() a.Reflected},
                    {f.btnAmpOper, Function() "1"}, {f.btnAmpFault, Function() "0"}, {f.btnAmpInterlock, Function() "0"},
                    {f.btnAmpSerialPoll, Function() a.SerialPoll}, {f.btnAmpLockedGet, Function() "0"},
                    {f.btnAmpStartupStateGet, Function() "0"}}
                For Each kv In shows
                    kv.Key.PerformClick()
                    Assert.Equal(kv.Value.Invoke(), f.tbxAmpResponse.Text)
                Next
                ' Uptime and runtime change between reads, so only their parse as Long is checked,
                ' with the text as the failure message.
                For Each b In {f.btnAmpUptime, f.btnAmpRuntime}
                    b.PerformClick()
                    Assert.True(Long.TryParse(f.tbxAmpResponse.Text, Nothing), f.tbxAmpResponse.Text)
                Next
                ' Commands change the stand-in's state.
                f.btnAmpMute.PerformClick()
                Assert.Equal("OK", f.tbxAmpResponse.Text)
                ' After Mute the operate query returns "0"; Unmute below restores "1" and clears
                ' the standby LED that Standby2 set.
                Assert.Equal("0", a.Operate)
                f.btnAmpStandby2.PerformClick()
                Assert.True(a.RemoteLeds.Standby)
                f.btnAmpUnmute.PerformClick()
                Assert.Equal("1", a.Operate)
                Assert.False(a.RemoteLeds.Standby)
                f.btnAmpLock.PerformClick()
                Assert.Equal("1", a.Locked)
                f.btnAmpUnlock.PerformClick()
                Assert.Equal("0", a.Locked)
                ' The boot state follows the checkbox itself, so its CheckedChanged handler must
                ' send the command.
                f.cbxAmpStartupState.Checked = True
                Assert.Equal("1", a.BootState)
                f.cbxAmpStartupState.Checked = False
                Assert.Equal("0", a.BootState)
                ' Custom query from the button and from Enter.
                f.tbxAmpManualCustom.Text = "TYPE?"
                f.btnAmpManualCustom.PerformClick()
                Assert.Equal("AMP, STD, 1", f.tbxAmpResponse.Text)
                f.tbxAmpManualCustom.Text = "LOCKED?"
                ' ChrW(13) is Enter; raising OnKeyPress directly reaches the textbox's key handler
                ' without a keyboard.
                Raise(f.tbxAmpManualCustom, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                Assert.Equal("0", f.tbxAmpResponse.Text)
                f.cbxAmpWaitSRQ.Checked = True
                Assert.True(a.WaitSRQ)
                f.cbxAmpWaitSRQ.Checked = False
                Assert.False(a.WaitSRQ)
            End Sub, Tcp)
    End Sub

    <Fact>
    Public Sub AutoTab_PollsSavesRateStopsOnErrorsAndSurvivesNoAmplifier()
        ' A stand-in that answers until it is told to go quiet, on another loopback address.
        Dim answering As Boolean = True
        Dim listener As New TcpListener(IPAddress.Parse("127.0.0.2"), 9761)
        listener.Start()
        Dim server As New Thread(
            Sub()
                Try
                    ' Only one client is accepted, and the Using closes the streams when the form
                    ' disconnects. The empty Catch absorbs the exception AcceptTcpClient throws if
                    ' listener.Stop runs before any client connects.
                    Using c = listener.AcceptTcpClient(), r As New StreamReader(c.GetStream()), w As New StreamWriter(c.GetStream())
                        Do
                            Dim line = r.ReadLine()
                            If line Is Nothing Then Exit Do
                            If answering Then w.Write("1" & vbLf) : w.Flush()
                        Loop
                    End Using
                Catch
                End Try
            End Sub) With {.IsBackground = True}
        server.Start()
        Try
            ' No amplifier: the tab polls without crashing.
            WithForm(
                Sub(f)
                    f.tcAmpMode.SelectedTab = f.tabAmpAuto
                    ' A condition that never holds turns WaitFor into a pumped 1.5 s pause, giving
                    ' the auto thread time to run passes with no board open.
                    WaitFor(Function() False, 1500)
                    ' The private AutoThread still being alive shows the poll loop survived
                    ' failing passes.
                    Assert.True(DirectCast(GetField(f, "AutoThread"), Thread).IsAlive)
                End Sub)
            WithForm(
                Sub(f)
                    ' Every pass writes the controls on the UI thread.
                    Dim offThread As Boolean = False
                    ' TextChanged runs on whichever thread set Text, so InvokeRequired here
                    ' records any write made off the UI thread; OR-ing keeps one bad pass
                    ' recorded.
                    AddHandler f.tbxAmpIdentify.TextChanged, Sub() offThread = offThread OrElse f.InvokeRequired
                    f.tcAmpMode.SelectedTab = f.tabAmpAuto
                    Assert.True(WaitFor(Function() f.tbxAmpIdentify.Text = "AmpSim,AMP100,0,1.0" AndAlso f.tbxAmpTemperature.Text <> "" AndAlso f.cbxAmpOperate.Checked))
                    Assert.False(offThread)
                    ' Setting Value raises ValueChanged, which is expected to store the rate in
                    ' settings at once.
                    f.nudAmpUpdateTime.Value = 300
                    Assert.Equal(300, My.MySettings.Default.UpdateRate)

                    f.cbxAmpAutoErrorBehaviour.Checked = True
                    f.lbxAmpDevice.SelectedIndex = f.lbxAmpDevice.Items.Add("TCP_127.0.0.2:9761: quiet")
                    Assert.True(WaitFor(Function() f.tbxAmpIdentify.Text = "1"))
                    ' Once that server goes quiet, queries fail and the form is expected to drop
                    ' the board: default colour and identify disabled.
                    answering = False
                    Assert.True(WaitFor(Function() f.lbxAmpDevice.BackColor = SystemColors.Control AndAlso Not f.btnAmpIdentify.Enabled))
                End Sub, Tcp)
        Finally
            ' Stopping the listener also ends the server thread's accept wait if no client ever
            ' came.
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub FrontPanel_ShowsDisplayLedsKeysStandbyAndGsiPanel()
        WithForm(
            Sub(f)
                Dim a = Amp(f)
                Dim offThread As Boolean = False
                ' Invalidated fires on the thread that called Invalidate, so the same check
                ' catches redraw requests from a worker thread.
                AddHandler f.pbxAmpDisplay.Invalidated, Sub() offThread = offThread OrElse f.InvokeRequired
                f.tcAmpMode.SelectedTab = f.tabAmpPanel
                Dim lit = Function() DirectCast(GetField(f, "litpixels"), Rectangle())
                ' litpixels is filled by the panel poll; more than 100 lit squares and the model
                ' from the identity reply show that a first frame was read.
                Assert.True(WaitFor(Function() lit() IsNot Nothing AndAlso lit().Length > 100 AndAlso CStr(GetField(f, "panelmodel")) = "AMP100"))
                Assert.Equal("AmpSim", GetField(f, "panelmanuf"))
                Assert.True(f.pbxAmpDisplay.Visible AndAlso Not f.pbxAmpGsiPanel.Visible)
                Dim before = lit()
                ' Panel key 2 should change the display, so the lit squares must differ from the
                ' copy taken before the click.
                f.btnAmpPanel2.PerformClick()
                Assert.True(WaitFor(Function() Not lit().SequenceEqual(before)))
                f.btnAmpPanel1.PerformClick()
                ' A lock sent through the amplifier directly, not through the form, must still
                ' show as the Local LED on a later panel poll.
                a.Query("LOCK")
                Assert.True(WaitFor(Function() DirectCast(GetField(f, "leds"), Sydelin.Amplifier.Leds).Local))
                a.Query("UNLOCK")
                ' Clicking the standby picture must light button_lit; UNMUTE afterwards puts the
                ' amplifier back into operate.
                Raise(f.pbxAmpButton, "OnClick", EventArgs.Empty)
                Assert.True(WaitFor(Function() CBool(GetField(f, "button_lit"))))
                a.Query("UNMUTE")
                Assert.False(offThread)
            End Sub, Tcp)
        ' A GSI amplifier, a second stand-in on another loopback address.
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(FormTests).Assembly.Location), "../../../../../stubs/AmpSim/bin/Debug/net48/AmpSim.exe")
        Dim gsi = Process.Start(New ProcessStartInfo("mono", """" & exe & """ --gsi 127.0.0.3 9761") With {.UseShellExecute = False})
        Try
            ' A fixed pause gives the process time to start listening before the form connects.
            Thread.Sleep(2000)
            WithForm(
                Sub(f)
                    f.tcAmpMode.SelectedTab = f.tabAmpPanel
                    f.lbxAmpDevice.SelectedIndex = f.lbxAmpDevice.Items.Add("TCP_127.0.0.3:9761: GSI")
                    ' For a GSI model the form swaps the pixel display for the GSI panel and
                    ' relabels power as F Total.
                    Assert.True(WaitFor(Function() f.pbxAmpGsiPanel.Visible AndAlso CStr(GetField(f, "panelmodel")) = "GSI100"))
                    Assert.False(f.pbxAmpDisplay.Visible)
                    Assert.Equal("F Total", f.lblAmpPower.Text)
                End Sub)
        Finally
            ' WaitForExit after Kill makes sure the process has ended before the test returns.
            gsi.Kill()
            gsi.WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub Close_SavesPositionAndSettingsWithoutThrowing()
        WithForm(
            Sub(f)
                ' Position and rate are changed to values unlike the 40,30 and 200 that WithForm
                ' seeded, so the check proves they were saved.
                f.Location = New Point(70, 60)
                f.nudAmpUpdateTime.Value = 400
                f.Close()
                Assert.True(f.IsDisposed)
                ' Reload rereads persisted settings, so the tuple compares what Close saved, not
                ' in-memory values.
                My.MySettings.Default.Reload()
                Assert.Equal((70, 60, 400, Tcp), (My.MySettings.Default.WindowX, My.MySettings.Default.WindowY, My.MySettings.Default.UpdateRate, My.MySettings.Default.AmpBoardId))
            End Sub, Tcp)
    End Sub
End Class
