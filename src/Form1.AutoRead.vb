' Polls an amplifier and mirrors its state on the form, in either a text view or a drawn front
' panel. AutoRead runs a pacing loop on its own thread and hands each pass to the UI thread
' through Invoke: text mode walks a list of Query entries built once, and panel mode reads the
' display bitmap and LED states. Each pass stores what it reads in shared fields (litpixels, leds,
' button_lit, the AutoReadAmpGsiLeds columns, led_current and led_latches) and invalidates only
' what changed. The Paint handlers then draw from those fields. AutoSrqHandler and AutoReadText
' share serPollTime to flash and then clear the service-request box.
Imports System.Math
Imports System.Threading
Imports Sydelin.Amplifier
Imports NationalInstruments.NI4882

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "AutoRead"

    Partial Private Structure Query
        ''' <summary>
        ''' Exactly one of the three output fields is set, picked by the control's runtime type in
        ''' the single-control constructor.
        ''' </summary>
        Public out_text As TextBox
        Public out_check As CheckBox
        Public out_pict As PictureBox
        Public enabled As Boolean
        Public querystring As String
        ''' <summary>
        ''' Set only by the DelegateFunc overload; the list uses it to run amp.SerialPoll in place
        ''' of a query string.
        ''' </summary>
        Public queryfunc As DelegateFunc
        ''' <summary>
        ''' Set only together with a query string; the GSI entries pass led_current and led_latches
        ''' here, which AutoLeds_Paint later draws.
        ''' </summary>
        Public out_vars As Object
        ''' <summary>
        ''' Set only by the TextBox overload; the list pairs tbxAmpCustomAuto with
        ''' tbxAmpCustomAutoQuery this way.
        ''' </summary>
        Public in_text As TextBox

        ''' <summary>
        ''' Compares exact types with Is, so a class derived from TextBox or CheckBox is not
        ''' matched. Any control not matched is cast to PictureBox, and that cast throws if it is
        ''' not one.
        ''' </summary>
        Public Sub New(ByVal controloutput As Control)
            If (controloutput.GetType() Is GetType(TextBox)) Then
                out_text = CType(controloutput, TextBox)
            ElseIf (controloutput.GetType Is GetType(CheckBox)) Then
                out_check = CType(controloutput, CheckBox)
            Else
                out_pict = CType(controloutput, PictureBox)
            End If
            ' Every other constructor chains here first, so each entry starts enabled.
            enabled = True
        End Sub

        ''' <summary>
        ''' Chaining through Me.New sets the output control and enabled before the extra argument is
        ''' stored.
        ''' </summary>
        Public Sub New(ByVal controloutput As Control, ByVal func As DelegateFunc)
            Me.New(controloutput)
            queryfunc = func
        End Sub

        Public Sub New(ByVal controloutput As Control, ByVal str As String)
            Me.New(controloutput)
            querystring = str
        End Sub

        Public Sub New(ByVal controloutput As Control, ByVal txtbox As TextBox)
            Me.New(controloutput)
            in_text = txtbox
        End Sub

        Public Sub New(ByVal controloutput As Control, ByVal str As String, ByVal vars As Object)
            Me.New(controloutput)
            querystring = str
            out_vars = vars
        End Sub
    End Structure

#Region "Text Polling"

    ''' <summary>
    ''' Runs on the UI thread under Invoke. The list is built only while autoQueries is Nothing, so
    ''' the GSI extras reflect amp.Type as it was on the first text pass.
    ''' </summary>
    Private Sub AutoReadText()

        Dim respstring As String = ""

        If (autoQueries Is Nothing) Then
            autoQueries = New List(Of Query)()
            autoQueries.Add(New Query(tbxAmpIdentify, "*IDN?"))
            autoQueries.Add(New Query(tbxAmpPower, "POWER?"))
            autoQueries.Add(New Query(tbxAmpReflected, "REFLECTED?"))
            autoQueries.Add(New Query(tbxAmpUptime, "UPTIME?"))
            autoQueries.Add(New Query(tbxAmpRuntime, "RUNTIME?"))
            autoQueries.Add(New Query(tbxAmpTemperature, "TEMP?"))
            autoQueries.Add(New Query(cbxAmpOperate, "OPERATE?"))
            autoQueries.Add(New Query(cbxAmpFault, "FAULT?"))
            autoQueries.Add(New Query(cbxAmpInterlock, "INTERLOCK?"))
            autoQueries.Add(New Query(cbxAmpLocked, "LOCKED?"))
            autoQueries.Add(New Query(tbxAmpSerPoll, AddressOf amp.SerialPoll))
            autoQueries.Add(New Query(tbxAmpCustomAuto, tbxAmpCustomAutoQuery))
            respstring = amp.Type
            Select Case respstring
                ' Any type string except this exact error text is examined. For example, "X,GSI-1"
                ' splits to field 1 "GSI-1", which contains GSI, so four more entries are added.
                Case Is <> "Error: Not Connected"
                    ' A type string without a comma has no field 1 and adds no GSI queries.
                    Try
                        If respstring.Split(","c)(1).Contains("GSI") Then
                            ' Both entries draw into the same picture box but fill different
                            ' arrays, one for current and one for latched states.
                            autoQueries.Add(New Query(pbxAmpStatusPicture, "F_STATE?", led_current))
                            autoQueries.Add(New Query(pbxAmpStatusPicture, "F_TRIP?", led_latches))
                            ' tbxAmpPower and tbxAmpReflected already have entries above, so on
                            ' GSI units each box gets two queries per pass, and these later ones
                            ' run second.
                            autoQueries.Add(New Query(tbxAmpPower, "F_LOC?"))
                            autoQueries.Add(New Query(tbxAmpReflected, "F_TRIP?"))
                        End If
                    Catch ex As IndexOutOfRangeException
                    End Try
            End Select
        End If

        ' serPollTime counts passes since the last SRQ, and each pass is taken as UpdateRate plus
        ' 100 ms. With UpdateRate 200 the products are 0, 300, 600 and 900, so the highlight
        ' clears on the fifth pass. After that the counter stops rising and the colours are reset
        ' on every pass.
        If (serPollTime * (My.Settings.UpdateRate + 100)) >= 1000 Then
            tbxServiceRq.ForeColor = Color.Black
            tbxServiceRq.BackColor = Color.White
        Else
            serPollTime += 1
        End If

        ' Entries run in list order, and the first failing Update ends the pass, so later entries
        ' are skipped until a pass succeeds that far.
        For Each q As Query In autoQueries

            If Not q.Update(amp) Then
                ' When checked, a failure disconnects and falls back to manual mode. Otherwise the
                ' pass pauses and the next pass starts again from the first entry.
                If (cbxAmpAutoErrorBehaviour.Checked) Then

                    amp.Close()

                    lbxAmpDevice.BackColor = SystemColors.Control

                    ' Manual mode sends the AutoRead loop into its infinite sleep on the next
                    ' iteration.
                    AmpMode = AmpModeEnum.MODE_MANUAL
                    AmpConnectui(False)
                    Exit Sub
                Else
                    Try
                        ' This runs under Invoke, so the 100 ms pause also holds the UI thread.
                        Thread.Sleep(100)
                    Catch ex As ThreadInterruptedException

                    End Try


                    Exit Sub

                End If
            End If


        Next
    End Sub

#End Region

#Region "Panel Polling"

    ''' <summary>
    ''' type 1 shows the standard panel and type 2 the GSI panel. Type 0 comes from AutoReadPanel
    ''' when the amplifier type has no second field, and hides both panels and the standby button.
    ''' It is called on every panel pass.
    ''' </summary>
    Private Sub AutoReadSetControls(ByVal type As Integer)
        Dim standardcontrols() As Control = {pbxAmpDisplay, btnAmpPanel1, btnAmpPanel2, btnAmpPanel3, btnAmpPanel4, _
                                            pbxAmpInterlock, _
                                            pbxAmpLocalLockout, _
                                            pbxAmpFault, _
                                            lblAmpInterlock, Label33, Label34, _
                                            cbxAmpInterlock, cbxAmpLocked, _
                                            tbxAmpSerPoll, lblAmpSerPoll}
        Dim gsicontrols() As Control = {pbxAmpGsiPanel}
        Dim standbycontrols() As Control = {pbxAmpButton}
        Dim c As Control

        For Each c In standardcontrols
            ' The loop stops at the first Nothing entry, so controls after it keep their
            ' visibility.
            If c Is Nothing Then Exit For
            If type = 1 Then c.Visible = True Else c.Visible = False
        Next

        For Each c In gsicontrols
            If c Is Nothing Then Exit For
            If type = 2 Then c.Visible = True Else c.Visible = False
        Next

        For Each c In standbycontrols
            If c Is Nothing Then Exit For
            If type = 0 Then c.Visible = False Else c.Visible = True
        Next

        ' Covers types 0 and 1. GSI units reuse the two labels for other readings and move the
        ' standby button down 45 px to clear the taller GSI panel.
        If type < 2 Then
            lblAmpPower.Text = "Power"
            lblAmpReflected.Text = "Reflected"
            pbxAmpButton.Location = New Point(pbxAmpButton.Location.X, ButtonHeight_Default)
        ElseIf type = 2 Then
            lblAmpPower.Text = "F Total"
            lblAmpReflected.Text = "F Latched"
            pbxAmpButton.Location = New Point(pbxAmpButton.Location.X, ButtonHeight_Default + 45)
        End If

        ' Resizes only while the panel tab is the selected one.
        If tcAmpMode.SelectedTab.Name = "tabAmpPanel" Then
            If (type = 2) Then
                TabResize(110, 0)
            Else
                TabResize(110, 0)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Converts the display bytes to rectangles before invalidating, so the paint that follows
    ''' draws the new frame.
    ''' </summary>
    Private Sub AutoReadAmpStandard()
        AutoReadSetControls(1)
        Dim buffer() As Byte
        Dim rl As Leds

        buffer = amp.Display
        FrontPanelDisplay_Update(buffer)
        pbxAmpDisplay.Invalidate()

        rl = amp.RemoteLeds

        ' Each LED is compared with its cached value and repainted only when it changed, which
        ' avoids a redraw on every pass.
        If (rl.Standby <> button_lit) Then
            button_lit = rl.Standby
            pbxAmpButton.Invalidate()
        End If

        If (rl.Interlock <> leds.Interlock) Then
            leds.Interlock = rl.Interlock
            pbxAmpInterlock.Invalidate()
        End If

        If (rl.Fault <> leds.Fault) Then
            leds.Fault = rl.Fault
            pbxAmpFault.Invalidate()
        End If

        If (rl.Local <> leds.Local) Then
            leds.Local = rl.Local
            pbxAmpLocalLockout.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' DISP_LEDS? is split on commas into three integers, whose bits fill the three GSI columns. A
    ''' field that cannot be converted lands in the catch, which turns the Power LED off.
    ''' </summary>
    Private Sub AutoReadAmpGsi()
        AutoReadSetControls(2)
        Dim refresh As Boolean = False
        Dim ledval As Boolean
        Dim tokens() As String
        Dim t1 As Int32
        Dim t2 As Int32
        Dim t3 As Int32
        Dim n As Int32

        ' The size is set on every pass; AutoReadAmpGsiUpdate places its columns within 350 by 150
        ' px.
        pbxAmpGsiPanel.Width = 350
        pbxAmpGsiPanel.Height = 150

        tokens = amp.Query("DISP_LEDS?").Split(","c)

        Try
            t1 = CInt(tokens(0))
            t2 = CInt(tokens(1))
            t3 = CInt(tokens(2))

            For n = 0 To 7
                ' Bits 0 to 7 of the first value go to modules 1 to 8. A non-zero And result
                ' converts to True.
                ledval = ((t1 >> n) And 1)
                If AutoReadAmpGsiLedsCol1(n) <> ledval Then refresh = True
                AutoReadAmpGsiLedsCol1(n) = ledval
            Next

            For n = 0 To 7
                ledval = ((t2 >> n) And 1)
                Select Case n
                    Case 7
                        ' Bit 7 of the second value is the ninth entry, drawn as Driver.
                        If AutoReadAmpGsiLedsCol1(8) <> ledval Then refresh = True
                        AutoReadAmpGsiLedsCol1(8) = ledval
                    Case 0 To 6
                        ' Bits 0 to 6 fill the second column in reverse order: bit 0 goes to index
                        ' 6 and bit 6 to index 0.
                        If AutoReadAmpGsiLedsCol2(6 - n) <> ledval Then refresh = True
                        AutoReadAmpGsiLedsCol2(6 - n) = ledval
                End Select
            Next

            For n = 0 To 7
                ledval = ((t3 >> n) And 1)
                Select Case n
                    Case 0
                        ' In the third value, bit 0 is Standby (index 1). Bits 1 to 4 map to
                        ' indices 5 down to 2, so bit 1 goes to RS-422 TX and bit 4 to PSU Enable.
                        If AutoReadAmpGsiLedsCol3(1) <> ledval Then refresh = True
                        AutoReadAmpGsiLedsCol3(1) = ledval
                    Case 1 To 4
                        If AutoReadAmpGsiLedsCol3(6 - n) <> ledval Then refresh = True
                        AutoReadAmpGsiLedsCol3(6 - n) = ledval
                    Case 5 To 6
                        ' Bits 5 and 6 map to indices 8 and 7 of the second column, drawn as
                        ' System Temp High and PSU Over Temp.
                        If AutoReadAmpGsiLedsCol2(13 - n) <> ledval Then refresh = True
                        AutoReadAmpGsiLedsCol2(13 - n) = ledval
                    Case 7
                        ' Bit 7 is inverted into button_lit: a clear bit lights the standby
                        ' button.
                        If (button_lit <> Not ledval) Then
                            button_lit = Not ledval
                            pbxAmpButton.Invalidate()
                        End If
                End Select
            Next

            ' Index 0 (Power) shows whether the last reply parsed. Changes to it do not set
            ' refresh.
            AutoReadAmpGsiLedsCol3(0) = True

        Catch ex As InvalidCastException
            AutoReadAmpGsiLedsCol3(0) = False
        End Try

        If refresh Then pbxAmpGsiPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws three columns at x 0, 125 and 250. The first two use 17 px rows and DrawLed colour 3
    ''' when set, or the unlit default when clear. The third uses 27 px rows, colour 0 when set and
    ''' 4 when clear. Labels follow the index mapping in AutoReadAmpGsi.
    ''' </summary>
    Private Sub AutoReadAmpGsiUpdate(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbxAmpGsiPanel.Paint
        Dim g As Graphics = e.Graphics
        Dim str As String
        Dim font As Font = New Font("Arial", 8, FontStyle.Regular)
        Dim lx As Integer
        Dim ly As Integer
        Dim i As Integer
        Dim state As Boolean

        lx = 0
        ly = 0
        i = 0
        For Each state In AutoReadAmpGsiLedsCol1
            Select Case i
                Case 8
                    str = "Driver"
                Case Else
                    str = "Module " + (i + 1).ToString
            End Select
            If state Then
                DrawLed(g, 3, lx, ly)
            Else
                DrawLed(g, -1, lx, ly)
            End If
            DrawText(g, str, font, lx + 20, ly + 1, 50, 15, 0)
            ly += 17
            i += 1
        Next

        lx = 125
        ly = 0
        i = 0
        For Each state In AutoReadAmpGsiLedsCol2
            Select Case i
                Case 0 To 3
                    str = "PSU " + (i + 1).ToString
                Case 4
                    str = "Module Over Temp"
                Case 5
                    str = "Trans Curr Unreg"
                Case 6
                    str = "PSU Power Fail"
                Case 7
                    str = "PSU Over Temp"
                Case Else
                    str = "System Temp High"
            End Select
            If state Then
                DrawLed(g, 3, lx, ly)
            Else
                DrawLed(g, -1, lx, ly)
            End If
            DrawText(g, str, font, lx + 20, ly + 1, 50, 15, 0)
            ly += 17
            i += 1
        Next

        lx = 250
        ly = 0
        i = 0
        For Each state In AutoReadAmpGsiLedsCol3
            Select Case i
                Case 0
                    str = "Power"
                Case 1
                    str = "Standby"
                Case 2
                    str = "PSU Enable"
                Case 3
                    str = "RF Enable"
                Case 4
                    str = "RS-422 RX"
                Case Else
                    str = "RS-422 TX"
            End Select
            If state Then
                DrawLed(g, 0, lx, ly)
            Else
                DrawLed(g, 4, lx, ly)
            End If
            DrawText(g, str, font, lx + 20, ly + 1, 50, 15, 0)
            ly += 27
            i += 1
        Next
        font.Dispose()

    End Sub

    ''' <summary>
    ''' Runs on the UI thread under Invoke. After a disconnect the rest of the method still runs in
    ''' this pass.
    ''' </summary>
    Private Sub AutoReadPanel()

        Dim respstring As String = ""

        amp.Check(respstring)

        ' The comparison is case-sensitive, so only this exact reply disconnects.
        If (respstring = "Error: not connected") Then
            amp.Close()

            lbxAmpDevice.BackColor = SystemColors.Control

            AmpMode = AmpModeEnum.MODE_MANUAL
            AmpConnectui(False)
        End If

        respstring = amp.Type
        Try
            ' A type without a comma has no field 1. The IndexOutOfRangeException then selects
            ' layout 0 instead of either reader.
            Select Case respstring.Split(","c)(1).Contains("GSI")
                Case True
                    AutoReadAmpGsi()
                Case False
                    AutoReadAmpStandard()
            End Select
        Catch ex As IndexOutOfRangeException
            AutoReadSetControls(0)
        End Try

        ' An identification reply in the usual four-field *IDN? form gives the manufacturer in
        ' field 0 and the model in field 1. Any other field count shows the placeholders without
        ' forcing a repaint.
        respstring = amp.Identification

        If Not respstring.StartsWith("Error") Then
            Dim respstr() As String
            respstr = respstring.Split(","c)
            If respstr.Length <> 4 Then
                panelmanuf = "Make"
                panelmodel = "Model"
            ElseIf panelmanuf <> respstr(0) Or panelmodel <> respstr(1) Then
                panelmanuf = respstr(0)
                panelmodel = respstr(1)
                tabAmpPanel.Invalidate()
            End If
        Else
            ' An error reply blanks both names once; later error passes find them empty and skip
            ' the repaint.
            If panelmanuf <> "" Or panelmodel <> "" Then
                panelmanuf = ""
                panelmodel = ""
                tabAmpPanel.Invalidate()
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Runs on its own thread. AmpMode is read fresh on each iteration, so a mode change takes
    ''' effect on the next pass. Invoke blocks until the pass has finished on the UI thread.
    ''' </summary>
    Private Sub AutoRead()
        Do
            ' Each pass runs on the UI thread, which owns the controls and paints the panel arrays;
            ' this thread only paces the passes. An Interrupt meant to wake a sleep can land in the
            ' wait for a pass instead; it only stops that wait.
            Try
            If (AmpMode = AmpModeEnum.MODE_TEXT) Then

                Invoke(New MethodInvoker(AddressOf AutoReadText))
            ElseIf (AmpMode = AmpModeEnum.MODE_PANEL) Then
                Invoke(New MethodInvoker(AddressOf AutoReadPanel))

            Else

                ' In manual mode the loop blocks here until Thread.Interrupt wakes it. A close whose
                ' interrupt was spent on the update-rate sleep has set ExitApp, so it is not entered.
                Try
                    If Not ExitApp Then Thread.Sleep(System.Threading.Timeout.Infinite)
                Catch ex As ThreadInterruptedException
                End Try

            End If
            Catch ex As ThreadInterruptedException
            End Try

            If ExitApp Then Exit Do

            Try
                ' UpdateRate is in milliseconds and is re-read before each sleep, so a change from
                ' nudAmpUpdateTime applies from the next pause.
                Thread.Sleep(My.Settings.UpdateRate)
            Catch ex As ThreadInterruptedException

            End Try
            ' A close whose interrupt was spent on this sleep has set ExitApp; a next pass would wait
            ' for the UI thread, which is joining this one.
        Loop Until ExitApp
    End Sub

    Private Sub AmpModeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcAmpMode.SelectedIndexChanged
        ' Forwards the tab change to TabChanged with Me as the sender.
        TabChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub AutoUpdateRateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudAmpUpdateTime.ValueChanged
        ' The value also feeds the SRQ highlight timing in AutoReadText.
        My.Settings.UpdateRate = CInt(nudAmpUpdateTime.Value)
    End Sub

    ''' <summary>
    ''' Reads the serial-poll byte into the box and highlights it. Resetting serPollTime to 0 starts
    ''' the countdown after which AutoReadText restores the colours.
    ''' </summary>
    Private Sub AutoSrqHandler(ByVal sender As System.Object, ByVal e As NationalInstruments.NI4882.NotifyData)
        tbxServiceRq.Text = amp.SerialPoll
        tbxServiceRq.ForeColor = Color.Red
        tbxServiceRq.BackColor = Color.Yellow
        serPollTime = 0
        ' Re-arms the notification on RQS, so the next service request calls this handler again.
        e.SetReenableMask(GpibStatusFlags.Rqs)
    End Sub

#End Region

    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' Copies the amplifier status text into the status box on each tick.
        tbxAmpStatus.Text = amp.Status
    End Sub

#Region "FrontPanel - Display"

    Private Sub FrontPanelDisplay_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbxAmpDisplay.Paint
        ' Nothing is drawn until FrontPanelDisplay_Update has filled both arrays. Unlit pixels are
        ' drawn first, then lit pixels with anti-aliasing on top.
        If (Not litpixels Is Nothing) AndAlso (Not unlitpixels Is Nothing) Then
            e.Graphics.FillRectangles(unlitbrush, unlitpixels)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            e.Graphics.FillRectangles(litbrush, litpixels)
        End If
    End Sub

    ''' <summary>
    ''' Each byte is one column of 8 vertical pixels, least significant bit at the top. Byte n goes
    ''' to column n Mod 128 in band n &gt;&gt; 7, with 8 pixels per band and each pixel a 2 by 2 px
    ''' rectangle. For example, n = 130 is band 1 and column 2, so bit 0 lands at (4, 16) and bit 1
    ''' at (4, 18).
    ''' </summary>
    Private Sub FrontPanelDisplay_Update(ByVal pixels() As Byte)
        Dim tbyte As Byte
        Dim lit As Integer
        Dim unlit As Integer
        Dim x As Integer
        Dim y As Integer
        Dim n As Integer

        lit = 0
        unlit = 0
        y = 0
        x = 0
        ' Room for 128 by 32 pixels, which is 512 bytes of four bands. The arrays are trimmed to
        ' the used counts after the loop.
        ReDim litpixels(0 To 128 * 32)
        ReDim unlitpixels(0 To 128 * 32)
        For Each tbyte In pixels
            y = (n >> 7) * 16
            x = (n Mod 128) * 2
            For b As Integer = 0 To 7
                If ((tbyte And 1) <> 0) Then
                    litpixels(lit) = New Rectangle(x, y, 2, 2)
                    lit += 1
                Else
                    unlitpixels(unlit) = New Rectangle(x, y, 2, 2)
                    unlit += 1
                End If
                y = y + 2
                tbyte = tbyte >> 1
            Next
            n = n + 1
        Next

        ReDim Preserve litpixels(0 To lit)
        ReDim Preserve unlitpixels(0 To unlit)

    End Sub

#End Region

#Region "FrontPanel - Button"

    ''' <summary>
    ''' Builds three concentric ellipse bounds inset 2, 6 and 14 px from the button's size. The
    ''' metal brush is a 45 degree grey gradient over a 4 px tile that repeats across each fill.
    ''' </summary>
    Private Sub FrontPanelButton_Init()

        Dim sx As Integer
        Dim w As Integer
        Dim h As Integer
        Dim x As Integer

        w = pbxAmpButton.Width
        h = pbxAmpButton.Height

        x = 2
        button_bound_out = New Rectangle(x, x, w - (x * 2), h - (x * 2))
        x = 6
        button_bound_mid = New Rectangle(x, x, w - (x * 2), h - (x * 2))
        x = 14
        button_bound_in = New Rectangle(x, x, w - (x * 2), h - (x * 2))

        button_litbrush = New SolidBrush(Color.Aqua)
        button_unlitbrush = New SolidBrush(Color.Black)
        x = 195
        sx = 111
        button_metal = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 4, 4), Color.FromArgb(sx, sx, sx), Color.FromArgb(x, x, x), 45)
    End Sub

    Private Sub FrontPanelButton_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbxAmpButton.Paint
        Dim g As Graphics = e.Graphics

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Only the middle ring changes colour; the outer and inner metal fills are drawn the same
        ' way in both states.
        If button_lit Then
            g.FillEllipse(button_metal, button_bound_out)
            g.FillEllipse(button_litbrush, button_bound_mid)
            g.FillEllipse(button_metal, button_bound_in)
        Else
            g.FillEllipse(button_metal, button_bound_out)
            g.FillEllipse(button_unlitbrush, button_bound_mid)
            g.FillEllipse(button_metal, button_bound_in)
        End If
    End Sub


    Private Sub FrontPanelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbxAmpButton.Click
        ' Sends standby only. The drawn button changes when a later panel pass updates button_lit.
        amp.Standby()
    End Sub

#End Region

#Region "FrontPanel - Panel"

    Private Sub FrontPanel_Init()

    End Sub

    ''' <summary>
    ''' Draws a frame inset b = 20 px. Straight edges stop m = 35 px short of each corner, and 70 px
    ''' arcs join them. The manufacturer name sits bottom-left and the model bottom-right.
    ''' </summary>
    Private Sub FrontPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tabAmpPanel.Paint

        Dim w As Integer
        Dim h As Integer
        Dim m As Integer
        Dim b As Integer
        Dim font As Font
        Dim textsize As Integer
        Dim g As Graphics

        w = tabAmpPanel.Width
        h = tabAmpPanel.Height
        m = 35
        b = 20

        g = e.Graphics()
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        font = New Font("Arial", 20, FontStyle.Italic)

        g.DrawString(panelmanuf, font, panelink.Brush, b + m, h - b - m)

        ' The model is right-aligned by measuring its width, wrapped at 300 px, and subtracting
        ' that from the right margin.
        textsize = CInt(g.MeasureString(panelmodel, font, 300).Width)
        g.DrawString(panelmodel, font, panelink.Brush, w - textsize - m, h - b - m)

        g.DrawLine(panelink, b + m, b, w - b - m, b)
        g.DrawLine(panelink, w - b, b + m, w - b, h - b - m)
        g.DrawLine(panelink, w - b - m, h - b, b + m, h - b)
        g.DrawLine(panelink, b, h - b - m, b, b + m)

        m = m * 2
        ' Each arc sweeps 100 degrees from its start angle, slightly more than a quarter turn, so
        ' neighbouring edges overlap a little.
        g.DrawArc(panelink, b, b, m, m, 175, 100)
        g.DrawArc(panelink, w - b - m, b, m, m, 265, 100)
        g.DrawArc(panelink, w - b - m, h - b - m, m, m, 355, 100)
        g.DrawArc(panelink, b, h - b - m, m, m, 85, 100)
        font.Dispose()

    End Sub

#End Region

#Region "FrontPanel - LEDs"


    ''' <summary>
    ''' Both bounds come from pbxAmpInterlock's size, inset 1 px and 4 px. All LED paints share
    ''' them, and DrawLed offsets copies of them.
    ''' </summary>
    Private Sub FrontPanelLeds_Init()

        Dim ti As Integer
        Dim tx As Integer
        Dim w As Integer
        Dim h As Integer


        w = pbxAmpInterlock.Width
        h = pbxAmpInterlock.Height

        ti = 1
        led_bound = New Rectangle(ti, ti, w - (ti * 2), h - (ti * 2))

        tx = 4
        led_bound1 = New Rectangle(tx, tx, w - (tx * 2), h - (tx * 2))
    End Sub

    Private Sub FrontPanelInterlock_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbxAmpInterlock.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' A lit LED is an outer and an inner fill; an unlit one is a single outer fill.
        If leds.Interlock Then
            e.Graphics.FillEllipse(led_lit1, led_bound)
            e.Graphics.FillEllipse(led_lit2, led_bound1)
        Else
            e.Graphics.FillEllipse(led_unlit, led_bound)
        End If

    End Sub

    Private Sub FrontPanelFault_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbxAmpFault.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If leds.Fault Then
            e.Graphics.FillEllipse(led_lit1, led_bound)
            e.Graphics.FillEllipse(led_lit2, led_bound1)
        Else
            e.Graphics.FillEllipse(led_unlit, led_bound)
        End If
    End Sub


    Private Sub FrontPanelLocalLockout_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbxAmpLocalLockout.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If leds.Local Then
            e.Graphics.FillEllipse(led_lit1, led_bound)
            e.Graphics.FillEllipse(led_lit2, led_bound1)
        Else
            e.Graphics.FillEllipse(led_unlit, led_bound)
        End If
    End Sub

#End Region

#Region "FrontPanel - AutoLeds"

    ''' <summary>
    ''' Walks '1' and '0' characters in four groups: the first two groups take 9 characters each,
    ''' the last two take 4, and two characters are skipped after each group. That gives at most 26
    ''' flags, matching the indices AutoLeds_Paint reads. It stops once led_array is full. A reply
    ''' too short for the walk sets every flag True.
    ''' </summary>
    Private Shared Sub AutoLeds_Update(ByRef resp As String, ByRef led_array() As Boolean)
        Dim lights() As Char
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim n As Integer

        Try
            lights = resp.ToCharArray()
            i1 = 0
            For i2 = 0 To 3
                For i3 = 0 To 8
                    ' Groups 2 and 3 end after their fourth character.
                    If (i2 > 1) And (i3 > 3) Then
                        Exit For
                    ElseIf n < led_array.Length Then
                        led_array(n) = (lights(i1).ToString() = "1")
                    Else
                        Exit Try
                    End If
                    i1 += 1
                    n += 1
                Next
                i1 += 2
            Next i2
        Catch ex As IndexOutOfRangeException
            For i1 = 0 To led_array.Length - 1
                led_array(i1) = True
            Next
        End Try
    End Sub

    Private Sub DrawText(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rotation As Integer)
        Dim gs As Drawing2D.GraphicsState
        Dim m As Drawing2D.Matrix

        gs = g.Save
        m = New Drawing2D.Matrix
        ' Rotates about (x, y). The matrix replaces the current transform, and Save and Restore
        ' put the caller's transform back afterwards.
        m.RotateAt(rotation, New PointF(x, y), Drawing2D.MatrixOrder.Append)
        g.Transform() = m
        g.DrawString(text, font, paneltxtcol, x, y, paneltxtfmt)
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' Offsets copies of the shared LED bounds to (x, y). Colours 0 to 3 select the led_gn, led_yw,
    ''' led_or and led_rd brush pairs, 4 the dark pair, and any other value the unlit pair.
    ''' </summary>
    Private Sub DrawLed(ByVal g As Graphics, ByVal colour As Integer, ByVal x As Integer, ByVal y As Integer)
        Dim rect1 As Rectangle
        Dim rect2 As Rectangle

        rect1 = led_bound
        rect2 = led_bound1
        rect1.Offset(x, y)
        rect2.Offset(x, y)

        Select Case colour
            Case 0
                g.FillEllipse(led_gn_lit1, rect1)
                g.FillEllipse(led_gn_lit2, rect2)
            Case 1
                g.FillEllipse(led_yw_lit1, rect1)
                g.FillEllipse(led_yw_lit2, rect2)
            Case 2
                g.FillEllipse(led_or_lit1, rect1)
                g.FillEllipse(led_or_lit2, rect2)
            Case 3
                g.FillEllipse(led_rd_lit1, rect1)
                g.FillEllipse(led_rd_lit2, rect2)
            Case 4
                g.FillEllipse(led_dark1, rect1)
                g.FillEllipse(led_dark2, rect2)
            Case Else
                g.FillEllipse(led_unlit1, rect1)
                g.FillEllipse(led_unlit2, rect2)
        End Select

    End Sub

    ''' <summary>
    ''' Draws nine module columns (DRV and M1 to M8) from x = 30 and four PSU columns from x = 245,
    ''' each 20 px wide with a label rotated 270 degrees. Module rows read flag indices n and n + 9,
    ''' and PSU rows read indices 18 to 21 and 22 to 25.
    ''' </summary>
    Private Sub AutoLeds_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbxAmpStatusPicture.Paint
        Dim g As Graphics
        Dim y As Integer
        Dim h As Integer
        Dim w As Integer
        Dim x As Integer
        Dim str As String
        Dim ti As Integer
        Dim font As Font
        Dim smallfont As Font
        Dim tx As Integer
        Dim modnum As Integer
        Dim n As Integer
        Dim p As Integer

        y = 5
        h = pbxAmpStatusPicture.Height - 6
        w = pbxAmpStatusPicture.Width

        g = e.Graphics

        font = New Font("Arial", 10, FontStyle.Italic)
        smallfont = New Font("Arial", 6, FontStyle.Regular)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        DrawText(g, "Current", smallfont, 0, 48, 20, 50, 0)
        DrawText(g, "Fault", smallfont, 8, 68, 20, 50, 0)
        DrawText(g, "Temp", smallfont, 220, 48, 20, 50, 0)
        DrawText(g, "AC_OK", smallfont, 214, 68, 20, 50, 0)

        For tx = 0 To 1
            For modnum = 0 To 8
                If tx = 0 Then
                    ti = 9
                    x = ((modnum + 1) * 20) + 10
                    If modnum = 0 Then str = "DRV" Else str = "M" + CStr(modnum)
                    n = modnum
                Else
                    If (modnum = 4) Then Exit For
                    ti = 4
                    x = ((modnum + 1) * 20) + 225
                    str = "PS" + CStr(modnum + 1)
                    n = modnum + 18
                End If
                g.DrawRectangle(paneltxtpen, x, y, 20, h)
                DrawText(g, str, font, x + 3, 40, 20, 40, 270)

                ' p is 2 times the current flag plus the latched flag. For example, current on and
                ' latched off gives p = 2, which selects the led_or pair.
                p = 0
                If led_current(n) Then p += 2
                If led_latches(n) Then p += 1
                DrawLed(g, p, x + 3, y + 40)
                p = 0
                If led_current(n + ti) Then p += 2
                If led_latches(n + ti) Then p += 1
                DrawLed(g, p, x + 3, y + 60)
            Next
        Next
        font.Dispose()
        smallfont.Dispose()

    End Sub

#End Region

#Region "testing"

    Private Sub ListTypes(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAmpList.Click
        Dim x() As String

        x = amp.Properties.ToArray()
        ' Lists the amplifier's properties as one comma-separated line.
        tbxAmpList.Text = String.Join(", ", x)
    End Sub

    Private Sub btnTestStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnTestStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TestLoop()

    End Sub

#End Region

End Class
