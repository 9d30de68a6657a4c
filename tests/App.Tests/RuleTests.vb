Imports System.Reflection
Imports Xunit

''' <summary>The rules the jobs rest on, driven with replies from a fake connection.</summary>
Public Class RuleTests
    Private Shared ReadOnly QueryType As Type = GetType(Form1).GetNestedType("Query", BindingFlags.NonPublic)

    Private Shared Function Update(q As Object, amp As Sydelin.Amplifier) As Boolean
        Return CBool(QueryType.GetMethod("Update").Invoke(q, {amp}))
    End Function

    <Fact>
    Public Sub AutoLedsUpdate_ReadsGroupsOf9_9_4_4AndFallsBackOnShortInput()
        Dim leds(25) As Boolean
        CallPrivate(Nothing, "AutoLeds_Update", "100000001, 010000000, 1000, 0001", leds)
        For i = 0 To 25
            Assert.Equal(i = 0 OrElse i = 8 OrElse i = 10 OrElse i = 18 OrElse i = 25, leds(i))
        Next
        ' Too short for the layout: every LED on.
        Dim all(25) As Boolean
        CallPrivate(Nothing, "AutoLeds_Update", "1000, 1", all)
        Assert.DoesNotContain(False, all)
        ' A shorter array stops the fill without error.
        Dim few(4) As Boolean
        CallPrivate(Nothing, "AutoLeds_Update", "010100000, 000000000, 0000, 0000", few)
        Assert.Equal({False, True, False, True, False}, few)
    End Sub

    <Fact>
    Public Sub FrontPanelDisplayUpdate_MapsByteColumnsToBandsOfTwoPixelSquares()
        Dim f As New Form1()
        Dim px(511) As Byte
        px(0) = &H1      ' top pixel of the first column
        px(130) = &H80   ' bottom pixel of the third column of the second band
        CallPrivate(f, "FrontPanelDisplay_Update", px)
        Dim lit = DirectCast(GetField(f, "litpixels"), Rectangle())
        Dim unlit = DirectCast(GetField(f, "unlitpixels"), Rectangle())
        Assert.Equal({New Rectangle(0, 0, 2, 2), New Rectangle(4, 30, 2, 2), Rectangle.Empty}, lit)
        Assert.Equal(512 * 8 - 2 + 1, unlit.Length)
        Assert.Equal(New Rectangle(0, 2, 2, 2), unlit(0))
        Assert.Equal(New Rectangle(254, 62, 2, 2), unlit(unlit.Length - 2))
    End Sub

    <Fact>
    Public Sub AutoReadAmpGsi_MapsDispLedsBitsToPanelColumns()
        Dim conn As New FakeConnection()
        Dim f = FormWithFake(conn)
        conn.Replies("DISP_LEDS?") = "129,129,35"
        CallPrivate(f, "AutoReadAmpGsi")
        ' t1 bits 0 and 7: modules 1 and 8; t2 bit 7: driver; t2 bit 0: column 2 index 6.
        Assert.Equal({True, False, False, False, False, False, False, True, True}, GetField(f, "AutoReadAmpGsiLedsCol1"))
        ' t3 bit 5: column 2 index 8; t3 bit 0: standby; bit 1: column 3 index 5; power on.
        Assert.Equal({False, False, False, False, False, False, True, False, True}, GetField(f, "AutoReadAmpGsiLedsCol2"))
        Assert.Equal({True, True, False, False, False, True}, GetField(f, "AutoReadAmpGsiLedsCol3"))
        Assert.True(CBool(GetField(f, "button_lit")))   ' t3 bit 7 clear
        ' A reply that does not parse turns the Power LED off.
        conn.Replies("DISP_LEDS?") = "0,x,0"
        CallPrivate(f, "AutoReadAmpGsi")
        Assert.False(DirectCast(GetField(f, "AutoReadAmpGsiLedsCol3"), Boolean())(0))
    End Sub

    <Fact>
    Public Sub AutoReadText_BuildsItsListFromATypeWithoutAComma()
        Dim conn As New FakeConnection()
        Dim f = FormWithFake(conn)
        conn.Replies("TYPE?") = "AMP100"
        CallPrivate(f, "AutoReadText")
        Assert.Equal(12, DirectCast(GetField(f, "autoQueries"), IList).Count)
    End Sub

    <Fact>
    Public Sub QueryUpdate_WritesTheFirstOutputFromTheFirstSource()
        Dim conn As New FakeConnection()
        Dim amp = FakeAmp(conn)
        Dim tb As New TextBox(), cb As New CheckBox(), inbox As New TextBox()
        conn.Replies("POWER?") = "12.5"
        Assert.True(Update(Activator.CreateInstance(QueryType, tb, "POWER?"), amp))
        Assert.Equal("12.5", tb.Text)
        ' A function goes before any string.
        Dim func As New Form1.DelegateFunc(Function() "from func")
        Assert.True(Update(Activator.CreateInstance(QueryType, tb, func), amp))
        Assert.Equal("from func", tb.Text)
        ' Typed text is sent; an empty box sends nothing and clears the output.
        inbox.Text = "POWER?"
        conn.Sent.Clear()
        Update(Activator.CreateInstance(QueryType, tb, inbox), amp)
        Assert.Equal({"POWER?"}, conn.Sent)
        inbox.Text = ""
        Update(Activator.CreateInstance(QueryType, tb, inbox), amp)
        Assert.Equal("", tb.Text)
        Assert.Single(conn.Sent)
        ' Checkboxes take "1" and "0"; anything else greys the box and keeps its state.
        For Each c In {("1", True, True), ("0", False, True), ("2", False, False)}
            conn.Replies("OPERATE?") = c.Item1
            Update(Activator.CreateInstance(QueryType, cb, "OPERATE?"), amp)
            Assert.Equal((c.Item2, c.Item3), (cb.Checked, cb.Enabled))
        Next
        ' A picture output fills its LED array.
        Dim leds(25) As Boolean
        conn.Replies("F_STATE?") = "000000000, 000000000, 0000, 0001"
        Update(Activator.CreateInstance(QueryType, New PictureBox(), "F_STATE?", leds), amp)
        Assert.True(leds(25))
    End Sub

    <Fact>
    Public Sub QueryUpdate_PassesUnknownCommandsAndFailsOnOtherErrors()
        Dim conn As New FakeConnection()
        Dim amp = FakeAmp(conn)
        Dim tb As New TextBox() With {.Text = "old"}
        ' Unrecognised: the pass goes on and the output is left alone.
        Assert.True(Update(Activator.CreateInstance(QueryType, tb, "NOPE?"), amp))
        Assert.Equal("old", tb.Text)
        ' Any other error fails the pass and leaves the output alone.
        conn.Replies("TEMP?") = "Error: comms failure"
        Assert.False(Update(Activator.CreateInstance(QueryType, tb, "TEMP?"), amp))
        Assert.Equal("old", tb.Text)
    End Sub

    ''' <summary>GPIBConnection over the GPIB stand-in, whose device is a server of this test's.</summary>
    <Fact>
    Public Sub GpibConnection_ReturnsDeviceErrorsAndTriggerFailures()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim replies As New Dictionary(Of String, String) From {{"*STB?", "32"}, {"*ESR?", "32"}, {"SYST:ERR?", "0,No error"}}
        Dim server As New Threading.Thread(
            Sub()
                Using c = listener.AcceptTcpClient(), r As New IO.StreamReader(c.GetStream()), w As New IO.StreamWriter(c.GetStream())
                    Dim line = r.ReadLine()
                    Do Until line Is Nothing OrElse line = "QUIT"
                        If replies.ContainsKey(line) Then w.Write(replies(line) & vbLf) : w.Flush()
                        line = r.ReadLine()
                    Loop
                End Using
            End Sub) With {.IsBackground = True}
        server.Start()
        Dim standin = Environment.GetEnvironmentVariable("NI4882_STANDIN")
        Environment.SetEnvironmentVariable("NI4882_STANDIN", "127.0.0.1:" & DirectCast(listener.LocalEndpoint, Net.IPEndPoint).Port)
        Dim conn As New Sydelin.GPIBConnection()
        Try
            Assert.Equal(Sydelin.ReturnCodes.S_FULL, conn.Open("GPIB.0.1"))
            ' The status byte flags an event and *ESR? reports a command error.
            Assert.Equal("Command Error : 0,No error" & vbCrLf, conn.Query("TEMP?"))
            ' A device that goes away makes the trigger's bus call fail.
            DirectCast(GetField(conn, "GpibDevice"), NationalInstruments.NI4882.Device).Write("QUIT")
            Assert.StartsWith("Error: ", conn.Trigger())
        Finally
            conn.Close()
            Environment.SetEnvironmentVariable("NI4882_STANDIN", standin)
            listener.Stop()
        End Try
    End Sub
End Class
