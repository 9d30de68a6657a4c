' Drives the amplifier tab of the main form. It resizes the window for each amplifier sub-tab and
' fills the device list from amp.Enumerate. It then opens the chosen resource and enables or
' disables the amplifier controls by the return code, and maps each button and check box to one
' property or call on the shared amp object. Most handlers clear a response box, pump the message
' loop so the blank is painted, and show the device's reply; readback handlers parse numeric
' replies into their NumericUpDown and fall back to the raw text. The GSI or standard control
' layout is chosen from the comma-separated fields of amp.Type.
Imports System
Imports System.Threading
Imports System.Math
Imports NationalInstruments.NI4882
Imports System.Net.Mail

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Window position and tab selection"
    ''' <summary>
    ''' Sizes the form and the nested amplifier controls from the stored default window size plus a
    ''' delta; deltaheight is subtracted, not added. Each child keeps a fixed margin inside its
    ''' parent. For example, with a default width of 800 and deltawidth 110, the form becomes 910
    ''' wide, TabControl 888, tcAmpMode 884, gbxAmpInterface 883 and tabAmpPanel 872.
    ''' </summary>
    Private Sub TabResize(ByVal deltawidth As Integer, ByVal deltaheight As Integer)
        Dim padding As Integer = 22
        ' Both defaults must be set; while either is Nothing the form keeps its current size.
        If Not (WindowWidth_Default Is Nothing Or WindowHeight_Default Is Nothing) Then
            Me.Width = WindowWidth_Default + deltawidth
            Me.Height = WindowHeight_Default - deltaheight

            gbxAmpInterface.Width = WindowWidth_Default - padding + deltawidth - 5
            TabControl.Width = WindowWidth_Default - padding + deltawidth

            tabAmpPanel.Width = WindowWidth_Default - padding + deltawidth - 16

            tcAmpMode.Width = WindowWidth_Default - padding + deltawidth - 4
            ' tcAmpMode is also pinned back to its fixed position on every resize.
            tcAmpMode.Location = New Point(6, 112)

        End If

    End Sub

    ''' <summary>
    ''' Sets AmpMode from the visible tab and sub-tab. Only the panel sub-tab widens the window;
    ''' every other choice restores the default size.
    ''' </summary>
    Private Sub TabChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        If TabControl.SelectedTab.Name = "tabPowerMeter" Then
            If tcMeterMode.SelectedTab.Name <> "tabMeterAuto" Then

                If tcMeterMode.SelectedTab.Name = "tabMeterLog" Then
                End If
            End If

        ElseIf TabControl.SelectedTab.Name = "tabAmplifier" Then

            If tcAmpMode.SelectedTab.Name = "tabAmpAuto" Then
                TabResize(0, 0)

                ' Interrupt wakes AutoThread if it is blocked in a sleep, wait or join, so the new
                ' mode is seen at once. If the thread is running, the interrupt takes effect the
                ' next time it blocks.
                AmpMode = AmpModeEnum.MODE_TEXT
                If AutoThread IsNot Nothing Then
                    AutoThread.Interrupt()
                End If
            ElseIf tcAmpMode.SelectedTab.Name = "tabAmpPanel" Then
                TabResize(110, 0)
                AmpMode = AmpModeEnum.MODE_PANEL
                If AutoThread IsNot Nothing Then
                    AutoThread.Interrupt()
                End If
            ElseIf tcAmpMode.SelectedTab.Name = "tabAmpCalibrate" Then
                TabResize(0, 0)
                ' CalibrateTabSelected queries amp.Type first, so the calibration labels and
                ' buttons match the connected model.
                CalibrateTabSelected()
                AmpMode = AmpModeEnum.MODE_MANUAL
            Else
                ' Any other amplifier sub-tab, and any other main tab below, falls back to manual
                ' mode at the default size.
                TabResize(0, 0)
                AmpMode = AmpModeEnum.MODE_MANUAL
            End If
        Else
            TabResize(0, 0)
            AmpMode = AmpModeEnum.MODE_MANUAL
        End If
    End Sub
#End Region

#Region "Amplifier interface"


    ''' <summary>
    ''' Fills lbxAmpDevice from amp.Enumerate and re-selects the resource saved in
    ''' My.Settings.AmpBoardId, then restores the update rate. It handles all three scan buttons.
    ''' </summary>
    Private Sub UpdateAdaptors() Handles btnAmpScan.Click, btnSigScan.Click, btnMeterScan.Click
        Dim valid As Boolean = True
        Dim Count As Integer = 0
        Dim devices As String()

        lbxAmpDevice.Items.Clear()
        lbxSigDevice.Items.Clear()
        lbxMeterDevice.Items.Clear()

        ' ToArray runs before the Nothing check, so Enumerate itself must return a sequence.
        devices = amp.Enumerate.ToArray()
        If devices IsNot Nothing Then
            For Each resource As String In devices
                If resource IsNot Nothing Then
                    lbxAmpDevice.Items.Add(resource)
                    If valid Then
                        Try
                            If My.Settings.AmpBoardId = resource Then
                                ' Selecting the matching entry raises SelectedIndexChanged, so
                                ' AmpChangeDevice opens that resource during the scan. If the
                                ' saved id appears twice, the later entry is selected and the
                                ' device is opened twice.
                                lbxAmpDevice.SelectedIndex = lbxAmpDevice.Items.Count - 1
                                Count = Count + 1
                            End If
                        Catch ex As Exception
                            MsgBox("Settings are corrupt")
                            valid = False
                        End Try
                    End If

                End If
            Next
        End If




        If valid Then
            Try
                ' A stored rate outside the NumericUpDown range throws here and is reported the
                ' same way as corrupt settings.
                nudAmpUpdateTime.Value = My.Settings.UpdateRate
            Catch
                MsgBox("Settings are corrupt")
                valid = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Type 1 shows only the GSI query buttons and hides the standard measurement and lock
    ''' controls; any other value does the reverse.
    ''' </summary>
    Private Sub ShowButtons(type As Integer)
        Dim allbuttons() As Control = {btnAmpSupplyA, btnAmpSupplyB, btnAmpSupplyC, btnAmpPower, _
         btnAmpReflected, btnAmpInterlock, btnAmpParallelPoll, cbxAmpWaitSRQ, _
            btnAmpLockedGet, btnAmpLock, btnAmpUnlock}

        Dim gsibuttons() As Control = {btnAmpGsiFLoc, btnAmpGsiFTrip, btnAmpGsiStatus, _
        btnAmpGsiCurrent}
        If (type = 1) Then
            For Each btn As Control In allbuttons
                btn.Visible = False
            Next
            For Each btn As Control In gsibuttons
                btn.Visible = True
            Next
        Else
            For Each btn As Control In allbuttons
                btn.Visible = True
            Next
            For Each btn As Control In gsibuttons
                btn.Visible = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected resource and sets the UI by the return code. S_ERROR leaves the controls
    ''' disabled and shows amp.LastError. S_FULL enables them. Any other code keeps them disabled
    ''' and forces manual mode. The list turns light green on any non-error open, and that choice is
    ''' saved as the board id.
    ''' </summary>
    Private Sub AmpChangeDevice() Handles lbxAmpDevice.SelectedIndexChanged
        lbxAmpDevice.BackColor = SystemColors.Control
        ' Controls are disabled before Open, so they stay off if the open fails.
        AmpConnectui(False)
        ret = amp.Open(CStr(lbxAmpDevice.SelectedItem))

        If ret <> Sydelin.ReturnCodes.S_ERROR Then
            Try
                ' A failure to store the setting is ignored, so the connection still proceeds.
                My.Settings.AmpBoardId = CStr(lbxAmpDevice.SelectedItem)
            Catch
            End Try
            lbxAmpDevice.BackColor = Color.LightGreen

            If ret = Sydelin.ReturnCodes.S_FULL Then
                AmpConnectui(True)
                ' AmpModeChanged is called directly to reapply the current mode now that a device
                ' is open.
                AmpModeChanged(Me, EventArgs.Empty)

            Else
                AmpConnectui(False)
                AmpMode = AmpModeEnum.MODE_MANUAL
                AmpModeChanged(Me, EventArgs.Empty)

            End If
        Else
            lbxAmpDevice.BackColor = SystemColors.Control
            tbxAmpResponse.Text = amp.LastError
            AmpConnectui(False)
        End If
        ' The GPIB-only clear and status controls appear only when the resource name contains
        ' GPIB, whether or not Open succeeded.
        If lbxAmpDevice.SelectedItem IsNot Nothing Then
            If lbxAmpDevice.SelectedItem.ToString.Contains("GPIB") Then
                btnAmpIFC.Visible = True
                btnAmpSDC.Visible = True
                tbxAmpStatus.Visible = True
            Else
                btnAmpIFC.Visible = False
                btnAmpSDC.Visible = False
                tbxAmpStatus.Visible = False

            End If
        Else
            btnAmpIFC.Visible = False
            btnAmpSDC.Visible = False
            tbxAmpStatus.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Enables or disables all listed amplifier controls together. The array holds Object, so
    ''' Enabled is set on each control by late binding.
    ''' </summary>
    Private Sub AmpConnectui(ByVal state As Boolean)
        For Each uctlconnect As Object In {btnAmpIdentify, btnAmpMute, btnAmpUnmute, _
            btnAmpPower, btnAmpReflected, btnAmpRuntime, btnAmpTemp, _
            btnAmpSupplyA, btnAmpSupplyB, btnAmpSupplyC, btnAmpSDC, _
            btnAmpStandby, btnAmpOper, btnAmpStandby2, btnAmpLock, btnAmpUnlock, _
            btnAmpLockedGet, btnAmpUptime, btnAmpClearTime, btnAmpFault, btnAmpInterlock, _
                btnAmpSetSN, btnAmpSetSNText, btnAmpManualCustom, _
            btnAmpPanel1, btnAmpPanel2, btnAmpPanel3, btnAmpPanel4, _
    btnAmpSetManuf, btnAmpSetModel, _
            cbxAmpFault, cbxAmpInterlock, _
            cbxAmpLocked, cbxAmpOperate, cbxAmpWaitSRQ, _
             btnAmpDemoOff, btnAmpDemoOn, btnAmpDemoCheck, _
        btnAmpScaleFwdGet, btnAmpScaleFwdGet2, btnAmpScaleRefGet, btnAmpScaleRefGet2, _
            btnAmpSetScaleFwd, btnAmpSetScaleFwd2, btnAmpSetScaleRef, btnAmpSetScaleRef2, _
        btnAmpSetCooltime, btnAmpGetCooltime, btnAmpSetOutputLimit, btnAmpGetOutputLimit, btnAmpSetTempLimit, btnAmpGetTempLimit, _
        btnAmpClearTemp, btnAmpStartupStateGet, cbxAmpStartupState}
            uctlconnect.Enabled = state
        Next

    End Sub

    ''' <summary>
    ''' The argument is evaluated before this runs, so the device call is already finished. Clearing
    ''' and DoEvents only make the box repaint blank before the reply appears, even when the reply
    ''' is unchanged.
    ''' </summary>
    Private Sub AmpShowQuery(ByVal s As String)
        tbxAmpResponse.Text = ""
        System.Windows.Forms.Application.DoEvents()
        tbxAmpResponse.Text = s
    End Sub

    ''' <summary>
    ''' Unlike AmpShowQuery, the command runs after the box is cleared and painted, so the box stays
    ''' empty while the device answers. An empty reply leaves it empty. The result passes through
    ''' the shared ret field.
    ''' </summary>
    Sub AmpSendCommand(ByVal s As String)
        tbxAmpResponse.Text = ""
        System.Windows.Forms.Application.DoEvents()
        ret = amp.Command(s)
        If ret <> "" Then
            tbxAmpResponse.Text = CStr(ret)
        End If
    End Sub


    Private Sub AmpExecuteQuery(ByVal query As AmpQuery)
        tbxAmpResponse.Text = ""
        System.Windows.Forms.Application.DoEvents()
        ' The query value is assigned to the shared ret field and compared with an empty string,
        ' so an empty result leaves the box blank.
        ret = query
        If ret <> "" Then
            tbxAmpResponse.Text = CStr(ret)

        End If
    End Sub

    Private Sub AmpWaitSRQ(ByVal sender As Object, ByVal e As EventArgs) Handles cbxAmpWaitSRQ.CheckedChanged
        ' Keeps the driver's SRQ wait flag and its serial-poll enable in step with the check box.
        amp.WaitSRQ = cbxAmpWaitSRQ.Checked
        If cbxAmpWaitSRQ.Checked Then
            amp.SerialPollEnable(True)
        Else
            amp.SerialPollEnable(False)
        End If
    End Sub

    Private Sub AmpIdentify(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpIdentify.Click
        AmpShowQuery(amp.Identification)
    End Sub

    ''' <summary>
    ''' Shows the type string and picks the button layout from its second comma-separated field. A
    ''' reply with fewer than two fields, or Nothing, throws and falls back to the standard layout.
    ''' </summary>
    Private Sub AmpType(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpType.Click
        Dim type As String = amp.Type
        AmpShowQuery(type)
        Try
            If (type.Split(",")(1).Contains("GSI")) Then
                ShowButtons(1)
            Else
                ShowButtons(0)
            End If
        Catch
            ShowButtons(0)
        End Try


    End Sub

    Private Sub AmpUptime(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpUptime.Click
        AmpShowQuery(amp.Uptime)
    End Sub

    Private Sub AmpRuntime(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpRuntime.Click
        AmpShowQuery(amp.Runtime)
    End Sub

    Private Sub AmpTemp(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpTemp.Click
        AmpShowQuery(amp.Temp)
    End Sub

    Private Sub btnSupplyA_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSupplyA.Click
        AmpShowQuery(amp.SupplyA)
    End Sub

    Private Sub btnSupplyB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSupplyB.Click
        AmpShowQuery(amp.SupplyB)
    End Sub

    Private Sub btnSupplyC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSupplyC.Click
        AmpShowQuery(amp.SupplyC)
    End Sub

    Private Sub btnPower_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpPower.Click
        AmpShowQuery(amp.Power)
    End Sub

    Private Sub btnReflected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpReflected.Click
        AmpShowQuery(amp.Reflected)
    End Sub

    Private Sub btnOper_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpOper.Click
        AmpShowQuery(amp.Operate)
    End Sub

    Private Sub btnFault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpFault.Click
        AmpShowQuery(amp.Fault)
    End Sub

    Private Sub btnInterlock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpInterlock.Click
        AmpShowQuery(amp.Interlock)
    End Sub

    Private Sub AmpSerPoll(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSerialPoll.Click
        AmpShowQuery(amp.SerialPoll)
    End Sub

    Private Sub AmpLockedGet(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpLockedGet.Click
        AmpShowQuery(amp.Locked)
    End Sub
    ''' <summary>
    ''' Writes the boot state, waits 100 ms and reads it back, so the box shows what the device
    ''' stored. Setting Checked to a different value raises this handler again, which writes the
    ''' read-back value.
    ''' </summary>
    Private Sub cbxAmpStartupState_CheckedChanged(sender As Object, e As EventArgs) Handles cbxAmpStartupState.CheckedChanged
        If (cbxAmpStartupState.Checked) Then
            amp.BootState = 1
        Else
            amp.BootState = 0
        End If
        Threading.Thread.Sleep(100)
        If (amp.BootState = 1) Then
            cbxAmpStartupState.Checked = True
        Else
            cbxAmpStartupState.Checked = False
        End If
    End Sub
    Private Sub btnAmpStartupStateGet_Click(sender As Object, e As EventArgs) Handles btnAmpStartupStateGet.Click
        AmpShowQuery(amp.BootState)
    End Sub
    Private Sub btnAmpGsiFLoc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpGsiFLoc.Click
        ' GSI-only queries are sent as raw strings through amp.Query rather than through typed
        ' properties.
        AmpShowQuery(amp.Query("F_LOC?"))

    End Sub
    Private Sub btnAmpGsiFTrip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpGsiFTrip.Click
        AmpShowQuery(amp.Query("F_TRIP?"))
    End Sub
    Private Sub btnAmpGsiStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpGsiStatus.Click
        AmpShowQuery(amp.Query("STATUS?"))
    End Sub

    Private Sub btnOperate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpUnmute.Click
        AmpSendCommand("UNMUTE")
    End Sub

    Private Sub btnMute_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpMute.Click
        AmpSendCommand("MUTE")

    End Sub

    Private Sub btnStandby_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpStandby.Click, btnAmpStandby2.Click
        AmpSendCommand("STANDBY")
    End Sub

    Private Sub cbxAmpLocked_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxAmpLocked.CheckedChanged
        ' Lock state is written as the strings 1 and 0. The lock and unlock buttons below write
        ' the same values without changing the check box.
        If cbxAmpLocked.Checked Then
            amp.Locked = "1"
        Else
            amp.Locked = "0"
        End If

    End Sub

    Private Sub AmpSDC(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSDC.Click
        ' Device-clear and interface-clear replies go straight to the response box without
        ' clearing it first.
        tbxAmpResponse.Text = amp.DeviceClear
    End Sub

    Private Sub AmpIFC(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpIFC.Click
        tbxAmpResponse.Text = amp.InterfaceClear
    End Sub


    Private Sub btnAmpUnlock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpUnlock.Click
        amp.Locked = "0"
    End Sub

    Private Sub btnAmpLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpLock.Click
        amp.Locked = "1"
    End Sub

    Private Sub btnAmpPanel1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpPanel1.Click
        ' Each panel button sends its own RemoteKey number, 1 to 4.
        amp.RemoteKey = 1
    End Sub

    Private Sub bntAmpPanel2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpPanel2.Click
        amp.RemoteKey = 2
    End Sub

    Private Sub bntAmpPanel3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpPanel3.Click
        amp.RemoteKey = 3
    End Sub

    Private Sub bntAmpPanel4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpPanel4.Click
        amp.RemoteKey = 4
    End Sub

    ''' <summary>
    ''' Sends the free-form text as a query, so a reply is read back; an empty reply leaves the box
    ''' blank.
    ''' </summary>
    Private Sub btnAmpManualCustom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpManualCustom.Click
        tbxAmpResponse.Text = ""
        System.Windows.Forms.Application.DoEvents()
        ret = amp.Query(tbxAmpManualCustom.Text)
        If ret <> "" Then
            tbxAmpResponse.Text = CStr(ret)
        End If
    End Sub

    Private Sub tbxAmpManualCustom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxAmpManualCustom.KeyPress
        ' Enter in the text box runs the same query as the button; the key press is not marked
        ' handled.
        If CStr(e.KeyChar) = vbCr Then
            btnAmpManualCustom_Click(sender, e)
        End If
    End Sub

    Private Sub SetSN(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetSN.Click
        ' Service writes in this group report the device reply in tbxAmpInternalResponse, not in
        ' the main response box.
        tbxAmpInternalResponse.Text = amp.SetSN(nudAmpSerialNumber.Value.ToString())
    End Sub

    Private Sub SetSNText(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetSNText.Click
        tbxAmpInternalResponse.Text = amp.SetSNText(txtAmpSerialNumberText.Text)
    End Sub

    Private Sub ClearTime(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpClearTime.Click
        tbxAmpInternalResponse.Text = amp.ClearTime()
    End Sub
    Private Sub btnAmpClearTemp_Click(sender As Object, e As EventArgs) Handles btnAmpClearTemp.Click
        tbxAmpInternalResponse.Text = amp.ClearTemp()
    End Sub

    Private Sub AmpSetManuf(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetManuf.Click
        tbxAmpInternalResponse.Text = amp.SetManuf(tbxAmpSetMnuf.Text)
    End Sub
    Private Sub AmpSetModel(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetModel.Click
        tbxAmpInternalResponse.Text = amp.SetModel(tbxAmpSetModel.Text)
    End Sub

    Private Sub btnAmpDemoOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpDemoOff.Click
        tbxAmpInternalResponse.Text = amp.SetDemo("0")
    End Sub
    Private Sub btnAmpDemoOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpDemoOn.Click
        tbxAmpInternalResponse.Text = amp.SetDemo("1")
    End Sub
    Private Sub btnAmpDemoCheck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpDemoCheck.Click
        tbxAmpInternalResponse.Text = amp.Demo
    End Sub

    ''' <summary>
    ''' Uses the GSI calibration layout only when amp.Type splits into exactly three comma fields
    ''' and the second contains GSI; otherwise the standard scale, limit and cool-down layout is
    ''' shown. A reply of A,GSI,B selects GSI here. A,GSI,B,C does not, although AmpType would show
    ''' GSI buttons for it.
    ''' </summary>
    Private Sub CalibrateTabSelected()
        Dim splittype() As String = amp.Type.Split(",")
        Dim allbuttons() As Control = {btnAmpSetScaleFwd, btnAmpSetScaleFwd2, btnAmpSetScaleRef, btnAmpSetScaleRef2, _
            btnAmpScaleFwdGet, btnAmpScaleFwdGet2, btnAmpScaleRefGet, btnAmpScaleRefGet2, _
        nudAmpScaleFwd, nudAmpScaleRef, btnAmpGetOutputLimit, btnAmpSetOutputLimit, nudAmpOutputLimit, _
        btnAmpSetCooltime, btnAmpGetCooltime, nudAmpCooltime}
        Dim gsibuttons() As Control = {btnAmpGsiFLoc, btnAmpGsiFTrip, btnAmpGsiStatus, _
        btnAmpGsiCurrent}
        If splittype.Length = 3 Then
            If splittype(1).Contains("GSI") Then
                For Each btn As Control In allbuttons
                    btn.Visible = False
                Next
                For Each btn As Control In gsibuttons
                    btn.Visible = True
                Next
                lblAmpCal1.Text = "Threshold Mod Current Sense"
                lblAmpCal2.Text = "Threshold Mod Fault/Enable"
                lblAmpCal3.Text = "Threshold PSU OverTemp"
                lblAmpCal4.Text = "Threshold PSU PowerFail"
                lblAmpCal5.Text = "Forget time"
                lblAmpCal6.Text = "Temperature limit"
                lblAmpCal7.Text = ""
                lblAmpCal5_2.Text = "x10mS"
                lblAmpCal6_2.Text = ""
                lblAmpCal7_2.Text = ""
                ' Return skips the standard layout below, so the GSI labels are not overwritten.
                Return
            End If
        End If
        For Each btn As Control In allbuttons
            btn.Visible = True
        Next
        For Each btn As Control In gsibuttons
            btn.Visible = False
        Next
        lblAmpCal1.Text = "Forward Scale"
        lblAmpCal2.Text = ""
        lblAmpCal3.Text = "Reflected Scale"
        lblAmpCal4.Text = ""
        lblAmpCal5.Text = "Output limit"
        lblAmpCal6.Text = "Temperature limit"
        lblAmpCal7.Text = "Cool down time"
        lblAmpCal5_2.Text = "% total fwd+ref"
        lblAmpCal6_2.Text = "degrees Celsius"
        lblAmpCal7_2.Text = "x 100mS"

    End Sub

    Private Sub btnAmpSetScaleFwd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetScaleFwd.Click
        ' The setters send the NumericUpDown value as text. The Fwd and Fwd2 setters share
        ' nudAmpScaleFwd, and the Ref pair shares nudAmpScaleRef.
        amp.ScaleFwd = nudAmpScaleFwd.Value.ToString
    End Sub
    Private Sub btnAmpSetScaleFwd2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetScaleFwd2.Click
        amp.ScaleFwd2 = nudAmpScaleFwd.Value.ToString
    End Sub
    Private Sub btnAmpSetScaleRef_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetScaleRef.Click
        amp.ScaleRef = nudAmpScaleRef.Value.ToString
    End Sub
    Private Sub btnAmpSetScaleRef2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetScaleRef2.Click
        amp.ScaleRef2 = nudAmpScaleRef.Value.ToString
    End Sub
    ''' <summary>
    ''' Parses the reply as Single using the current culture. A value outside the control's Minimum
    ''' to Maximum range makes the Value assignment throw. Either failure shows the raw reply in
    ''' tbxAmpCalibrateResponse instead; a non-numeric reply or a scale above Maximum both end up
    ''' there.
    ''' </summary>
    Private Sub btnAmpScaleFwdGet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpScaleFwdGet.Click
        Dim s As String
        Dim fl As Single
        s = amp.ScaleFwd
        If Single.TryParse(s, fl) Then
            Try
                nudAmpScaleFwd.Value = fl
            Catch ex As Exception
                tbxAmpCalibrateResponse.Text = s
            End Try
        Else
            tbxAmpCalibrateResponse.Text = s
        End If

    End Sub
    ''' <summary>
    ''' Reads the second forward scale into the same control as the first, so whichever was read
    ''' last is shown.
    ''' </summary>
    Private Sub btnAmpScaleFwdGet2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpScaleFwdGet2.Click
        Dim s As String
        Dim fl As Single
        s = amp.ScaleFwd2
        If Single.TryParse(s, fl) Then
            Try
                nudAmpScaleFwd.Value = fl
            Catch ex As Exception
                tbxAmpCalibrateResponse.Text = s
            End Try
        Else
            tbxAmpCalibrateResponse.Text = s
        End If

    End Sub
    Private Sub btnAmpScaleRefGet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpScaleRefGet.Click
        Dim s As String
        Dim fl As Single
        s = amp.ScaleRef
        If Single.TryParse(s, fl) Then
            Try
                nudAmpScaleRef.Value = fl
            Catch
                tbxAmpCalibrateResponse.Text = s
            End Try
        Else
            tbxAmpCalibrateResponse.Text = s
        End If
    End Sub
    Private Sub btnAmpScaleRefGet2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpScaleRefGet2.Click
        Dim s As String
        Dim fl As Single
        s = amp.ScaleRef2
        If Single.TryParse(s, fl) Then
            Try
                nudAmpScaleRef.Value = fl
            Catch
                tbxAmpCalibrateResponse.Text = s
            End Try
        Else
            tbxAmpCalibrateResponse.Text = s
        End If
    End Sub

    ''' <summary>
    ''' Cool-down time is written as the NumericUpDown value. The standard layout labels it in units
    ''' of 100 ms, so 50 means 5 seconds.
    ''' </summary>
    Private Sub btnAmpSetCooltime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetCooltime.Click
        amp.CoolDownTime = nudAmpCooltime.Value
    End Sub

    ''' <summary>
    ''' Integer parsing rejects fractional replies, so a reply such as 12.5 appears as raw text
    ''' rather than being rounded.
    ''' </summary>
    Private Sub btnAmpGetCooltime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpGetCooltime.Click
        Dim s As String
        Dim fl As Integer
        s = amp.CoolDownTime
        If Integer.TryParse(s, fl) Then
            Try
                nudAmpCooltime.Value = fl
            Catch ex As Exception
                tbxAmpCalibrateResponse.Text = s
            End Try
        Else
            tbxAmpCalibrateResponse.Text = s
        End If
    End Sub
    Private Sub btnAmpSetOutputLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetOutputLimit.Click
        amp.OutputLimit = nudAmpOutputLimit.Value
    End Sub
    ''' <summary>
    ''' Output limit readback follows the same parse-or-show-raw pattern. The standard layout labels
    ''' the value as a percentage of total forward plus reflected power.
    ''' </summary>
    Private Sub btnAmpGetOutputLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpGetOutputLimit.Click
        Dim s As String
        Dim fl As Integer
        s = amp.OutputLimit
        If Integer.TryParse(s, fl) Then
            Try
                nudAmpOutputLimit.Value = fl
            Catch ex As Exception
                tbxAmpCalibrateResponse.Text = s
            End Try
        Else
            tbxAmpCalibrateResponse.Text = s
        End If
    End Sub
    ''' <summary>
    ''' nudAmpTempLimit and its two buttons are not in the list that CalibrateTabSelected hides, so
    ''' they stay visible in both layouts.
    ''' </summary>
    Private Sub btnAmpSetTempLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpSetTempLimit.Click
        amp.TemperatureLimit = nudAmpTempLimit.Value
    End Sub

    Private Sub btnAmpGetTempLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAmpGetTempLimit.Click
        Dim s As String
        Dim fl As Integer
        s = amp.TemperatureLimit
        If Integer.TryParse(s, fl) Then
            Try
                nudAmpTempLimit.Value = fl
            Catch ex As Exception
                tbxAmpCalibrateResponse.Text = s
            End Try
        Else
            tbxAmpCalibrateResponse.Text = s
        End If
    End Sub

#End Region




End Class
