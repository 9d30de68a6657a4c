Imports Microsoft.Win32
Imports System.Threading
Imports System.String

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Device change"
    ''' <summary>
    ''' 537 is WM_DEVICECHANGE; the listed WParam values are device-change events, including arrival
    ''' and removal, so the adaptor list is rebuilt when hardware is plugged in or pulled out.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If ((m.Msg = WM_DEVICECHANGE) _
                    AndAlso ((m.WParam = DBT_DEVNODES_CHANGED) _
                    Or (m.WParam = DBT_DEVICEARRIVAL) _
                    Or (m.WParam = DBT_DEVICEREMOVEPENDING) _
                    Or (m.WParam = DBT_DEVICEREMOVECOMPLETE) _
                    Or (m.WParam = DBT_CONFIGCHANGED))) Then
            UpdateAdaptors()
        End If

        ' Always passed on to the base handler, even after a rescan, so normal window messages
        ' keep working.
        MyBase.WndProc(m)
    End Sub
#End Region ' Device change

#Region "FormLoad"

    Private Sub FormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A thread's name can be set only once, so this must not run again on the same thread.
        Threading.Thread.CurrentThread.Name = "MainThread"

        ' Manual placement makes Windows use the Location set below instead of choosing its own
        ' position.
        Me.StartPosition = FormStartPosition.Manual
        Dim loc As Point
        loc.X = My.Settings.WindowX
        loc.Y = My.Settings.WindowY

        ' If window position is not set (-1), center on screen.
        If (loc.X = -1) Then
            ' "/" gives a Double that is rounded back to Integer, e.g. (1920 - 801) / 2 = 559.5
            ' rounds to 560.
            loc.X = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        End If

        If (loc.Y = -1) Then
            loc.Y = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
        End If


        Dim rect As New Rectangle
        ' Uses the working area of the monitor containing loc, so a position saved on a second
        ' screen stays there.
        rect = Screen.GetWorkingArea(loc)

        ' Ensure the window does not appear offscreen
        If ((loc.X + Me.Width) > (rect.Width + rect.X)) Then
            ' Only the right and bottom edges are pulled back, e.g. rect.X 1920, Width 1920, loc.X
            ' 3500, form width 800 gives 3040.
            loc.X = (rect.Width + rect.X) - Me.Width
        End If

        If ((loc.Y + Me.Height) > (rect.Height + rect.Y)) Then
            loc.Y = (rect.Height + rect.Y) - Me.Height
        End If

        Me.Location = loc

        ' Put the interface stuff in the box on the left
        gbxAmpInterface.Parent = Me
        ' Put the amp tab control in the box on the right
        tcAmpMode.Parent = Me

        ' Hide the tab control
        TabControl.Visible = False

        'Delete tabs that are not being used
        tabAmpInternal.Dispose()
        ' Disposing a tab page also removes it from its tab control.
        tabAmpDebug.Dispose()
        tabAmpUpdate.Dispose()
        tabAmpCalibrate.Dispose()

        ' Delete unuused text boxes
        tbxAmpCustomAuto.Visible = False
        tbxAmpCustomAutoQuery.Visible = False

        'delete unused pic holders
        pbxAmpStatusPicture.Dispose()

        'Don't show debug buttons because we check all the time.
        ShowButtons(0)        'make debug buttons disappear

        ' Created before the threads start, and FormClose calls amp.Close() on it.
        amp = New Sydelin.Amplifier()

        'Interval for logging with meter
        nudAmpUpdateTime.Value = My.Settings.UpdateRate
        'needed for amp adaptor in serial numbers
        UpdateAdaptors()

        'Creates and starts the thread which updates the status bar display
        tmrStatus.Interval = 250
        ' 250 ms refreshes the status bar four times a second.
        tmrStatus.Start()

        nudMeterLogRate.Value = 10

        'Set the default enable register for loading calibration
        tbxMeterCustomSend1.Text = "*ESE 60;*SRE 48;*PRE 64"
        tbxMeterCustomSend2.Text = "STAT:QUES:ENABLE 17;VOLT:ENABLE 65535"

        'Create the thread to automatically check all states
        AutoThread = New Thread(AddressOf AutoRead)
        AutoThread.Name = "AutoThread"
        ' AutoThread is stopped in FormClose through ExitApp and Interrupt.
        AutoThread.Start()

        TestThread = New Thread(AddressOf TestLoop)
        TestThread.Name = "TestThread"
        TestThread.Start()

        'Load front panel values/defaults
        FrontPanel_Init()
        FrontPanelButton_Init()
        FrontPanelLeds_Init()

        'Hide vestigial GUI elements 
        btnAmpIFC.Visible = False
        btnAmpSDC.Visible = False
        tbxAmpStatus.Visible = False
        pbxAmpGsiPanel.Visible = False

        'Subtract the default adjustment from the width and height because of the way the toolstrip handles resolution changes
        Me.Width -= 15
        Me.Height -= 37     'There's something else going on with an Int Power Supply part# that complicates this
        'Get the default window size and button location before any adjustment
        WindowWidth_Default = Me.Width
        WindowHeight_Default = Me.Height
        ButtonHeight_Default = pbxAmpButton.Location.Y

        'Start off thinking this is an internal supply
        AmpModeChanged(Me, EventArgs.Empty)

    End Sub
#End Region ' FormLoad

#Region "FormClose"
    Private Sub FormClose(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'Reset auto mode on exit
        Try
            ' The flag is set before Interrupt so the thread sees it once it is woken from a sleep
            ' or wait.
            ExitApp = True
            AutoThread.Interrupt()
            ' Join blocks until the polling thread ends, so amp is closed only after AutoThread
            ' has finished.
            AutoThread.Join()

            amp.Close()

            ' If any earlier step throws, these are skipped and the last saved position is kept.
            My.Settings.WindowX = Me.Location.X
            My.Settings.WindowY = Me.Location.Y

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' Runs even after an error, because it sits outside the Try.
        My.Settings.Save()

    End Sub
#End Region ' FormClose

#Region "FormDispose"
    ''' <summary>
    ''' Releases the brushes, images and pens used to paint the front panel and LEDs.
    ''' </summary>
    Private Sub FormDispose()
        litbrush.Dispose()
        unlitbrush.Dispose()
        led_lit1.Dispose()
        led_lit2.Dispose()
        led_unlit.Dispose()
        button_litbrush.Dispose()
        button_unlitbrush.Dispose()
        button_metal.Dispose()

        led_gn_lit1.Dispose()
        led_gn_lit2.Dispose()
        led_yw_lit1.Dispose()
        led_yw_lit2.Dispose()
        led_or_lit1.Dispose()
        led_or_lit2.Dispose()
        led_rd_lit1.Dispose()
        led_rd_lit2.Dispose()
        led_unlit1.Dispose()
        led_unlit2.Dispose()
        led_dark2.Dispose()
        led_dark1.Dispose()

        panelink.Dispose()
        paneltxtfmt.Dispose()
        paneltxtpen.Dispose()
    End Sub
#End Region ' FormDispose

#Region "Amplifier Cal"

#End Region 'Amplifier Cal

End Class
