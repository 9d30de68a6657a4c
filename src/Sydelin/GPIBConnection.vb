Imports NationalInstruments.NI4882

Namespace Sydelin
Public Class GPIBConnection
    Implements Connection, IDisposable

    Dim GpibDevice As Device
    Dim GpibBoard As Board
    ''' <summary>
    ''' Shared by every connection, so only one bus operation runs at a time across all instances.
    ''' SpinLock is not reentrant: a method must release it before calling another method here that
    ''' takes it. It must stay a field and never be copied to a local, because SpinLock is a
    ''' structure.
    ''' </summary>
    Shared GPIBAccess As Threading.SpinLock
    Dim GpibBoardIndex As Integer
    Dim PollFlags As SerialPollFlags

    Dim message As String    'general purpose message string
    Dim waitSrq As Boolean = False
    Dim seenSrq() As Microsoft.Win32.SafeHandles.SafeWaitHandle    'array of events to wait for possible ESR

    Dim locktimeout As Integer = 1000 'lock timeouts in milliseconds

    Dim debug_on As Boolean = False

    'prepare to send string.  Convert embedded \n etc to usefull symbols
    Private Function formatstr(ByVal str As String) As String
        ' Trims LF from both ends, then shows the remaining LF and CR as the two-character texts
        ' \n and \r. E.g. "1.5" + LF becomes "1.5", and "A" + CR + LF + "B" becomes "A\r\nB".
        Return str.Trim(vbLf).Replace(vbLf, "\n").Replace(vbCr, "\r")
    End Function
    'prepare to receive string.  Convert embedded tokens to useful symbols
    Private Function unformatstr(ByVal str As String) As String
        ' Appends LF unless it is already last, so "*ESR?\n" and "*ESR?" both go out as "*ESR?" +
        ' LF. This matches the LF end-of-string set on the board. s.Last needs at least one
        ' character; Query returns early on an empty string.
        Dim s As String = str.Replace("\n", vbLf).Replace("\r", vbCr)
        If s.Last <> vbLf Then s = s + vbLf
        Return s
    End Function

    'debugging
    Private Sub Debug(ByVal s As String)
        If debug_on Then Console.WriteLine(Threading.Thread.CurrentThread.Name + ":GPIB:" + s)
    End Sub

    'constructor.  check there are GPIB adaptors in this system
    Public Sub New()

        ' Only board 0 is probed. ArgumentException and TypeInitializationException are swallowed
        ' silently, and only a GpibException shows a message box. None of these three escapes the
        ' constructor.
        Try
            Dim testboard As New Board(0)
            testboard.Dispose()
        Catch ex As ArgumentException
        Catch ex As TypeInitializationException
        Catch ex As GpibException
            MsgBox("Failure initialising GPIB: " + ex.Message)
        End Try

    End Sub

    'Look for connected devices.  Should return a list of devices in the form
    ' GPIB.1.address
    Public Function Enumerate() As List(Of String) Implements Connection.Enumerate
        Dim count As Integer

        ' Starts as an empty list, returned unchanged when the lock cannot be taken or no board
        ' responds.
        Enumerate = New List(Of String)

        Debug("Enumerate:")

        Windows.Forms.Cursor.Current = Cursors.WaitCursor


        Dim lockflag As Boolean = False
        GPIBAccess.TryEnter(locktimeout, lockflag)
        If lockflag = False Then
            Debug("Enumerate: lock failed")
            Debug("Enumerate done")
            Exit Function
        End If

        Dim BoardTestError As Boolean = False
        Dim i As Integer = 0
        ' Probes board indices 0 to 5. An invalid-handle error sets BoardTestError so the
        ' remaining indices are skipped. A bus error or any other error moves on to the next
        ' index.
        Do
            If Not BoardTestError Then
                Try
                    ' Using disposes the probe board on every path, a skipped board included.
                    Using testboard As New Board(i)

                        'check if adaptor actually exists
                        testboard.SendInterfaceClear()
                        ' A board that cannot act as system controller is treated as absent.
                        If testboard.IsSystemController = False Then Throw New Exception("Could not get CIC status")

                        'set timings
                        testboard.IOTimeout = TimeoutValue.T10s
                        testboard.EndOfStringCharacter = &HA   '&HA is LF
                        testboard.SetEndOnWrite = True
                        testboard.TerminateReadOnEndOfString = True

                        'we found a board (index i)
                        ' The board entry is added before listeners are searched, so a board with no
                        ' listeners still appears as GPIB.n. Example: board 0 with listeners at 3 and
                        ' 9 gives GPIB.0, GPIB.0.3, GPIB.0.9.
                        Enumerate.Add("GPIB." + i.ToString)
                        count += 1
                        Debug("Enumerate: found board: " + i.ToString)

                        'look for listeners
                        Dim list As AddressCollection = testboard.FindListeners()
                        If list.Count > 0 Then
                            For Each addr As Address In list
                                Enumerate.Add("GPIB." + i.ToString + "." + addr.PrimaryAddress.ToString)
                                Debug("Enumerate: found device: " + addr.PrimaryAddress.ToString)
                                count += 1
                            Next

                        Else
                            Throw New Exception("No devices found")
                        End If
                    End Using
                Catch ex As Exception
                    If ex.Message = "GPIB bus error" Then
                        'bus error: try the next board
                    ElseIf ex.Message = "The input handle is invalid or out of range" Then
                        BoardTestError = True
                    End If
                End Try
            End If
            i += 1
        Loop While i < 6
        If lockflag = True Then GPIBAccess.Exit()

        Windows.Forms.Cursor.Current = Cursors.Default
        Debug("Enumerate done")
    End Function

    ''' <summary>
    ''' Disposes any open board and device, then opens and configures adaptorIndex. Returns False on
    ''' any exception. GpibBoardIndex is set to adaptorIndex on both outcomes. The caller holds the
    ''' lock.
    ''' </summary>
    Private Function tryAdaptor(ByVal adaptorIndex As Integer) As Boolean

        'go as per connect but don't change the current names
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'tidy up any existing connections
            If GpibBoard IsNot Nothing Then GpibBoard.Dispose()
            GpibBoard = Nothing
            If GpibDevice IsNot Nothing Then GpibDevice.Dispose()
            GpibDevice = Nothing

            'connect to board
            GpibBoard = New Board(adaptorIndex)

            'check if adaptor actually exists
            GpibBoard.SendInterfaceClear()
            If GpibBoard.IsSystemController = False Then Throw New Exception("Could not get CIC status")

            'set timings
            GpibBoard.IOTimeout = TimeoutValue.T10s
            ' The LF end-of-string setting, together with SetEndOnWrite and
            ' TerminateReadOnEndOfString, pairs with unformatstr appending LF to every write.
            ' Reads stop at the first LF.
            GpibBoard.EndOfStringCharacter = &HA   '&HA is LF
            GpibBoard.SetEndOnWrite = True
            GpibBoard.TerminateReadOnEndOfString = True

            GpibBoardIndex = adaptorIndex

            Windows.Forms.Cursor.Current = Cursors.Default
            Return True

        Catch ex As Exception
            GpibBoardIndex = adaptorIndex
            Windows.Forms.Cursor.Current = Cursors.Default
            Return False
        End Try

    End Function

    'general purpose callback for serial polling events
    Private Sub serialPollService(ByVal sender As Object, ByVal notifyData As NotifyData)

        ' Runs from the driver notification registered in SerialPollEnable. If the lock stays busy
        ' past locktimeout, PollFlags keeps its previous value.
        If GpibDevice Is Nothing Or GpibBoard Is Nothing Then Exit Sub
        Dim lockflag As Boolean = False
        GPIBAccess.TryEnter(locktimeout, lockflag)
        If lockflag = True Then
            PollFlags = GpibDevice.SerialPoll()
            GPIBAccess.Exit()
        End If

    End Sub

    'Connect to a named device (the one returned by enumerate(s)
    'device name format: GPIB.(adaptor).(address)
    Public Function Open(ByVal device As String) As ReturnCodes Implements Connection.Open

        'parse name
        Dim names() As String = device.Split(".")
        ' Name format is GPIB.adaptor[.address], and names(1) is the adaptor index. A name with no
        ' "." or a non-numeric part throws here, before the Try.
        Dim boardIndex As Integer = Convert.ToInt32(names(1))

        Dim lockflag As Boolean = False
        Debug("Open")

        Try

            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Debug("Open: lock failed")
                Return ReturnCodes.S_ERROR
            End If
            If tryAdaptor(adaptorIndex:=boardIndex) = True Then
                'connected to GPIB board.  Try device list.
                If names.Length = 3 Then
                    'we have a single device name
                    Dim devaddr As Integer = Convert.ToInt32(names(2))
                    ' CByte needs an address from 0 to 255; larger values throw and give S_ERROR.
                    GpibDevice = New Device(GpibBoardIndex, CByte(devaddr))
                    GpibDevice.IOTimeout = TimeoutValue.T10s
                    GPIBAccess.Exit()
                    Debug("Open: ok")
                    Return ReturnCodes.S_FULL
                Else
                    GPIBAccess.Exit()
                    Debug("Open: part")
                    ' Only a board was opened (GPIB.n). GpibDevice stays Nothing, so Attached is
                    ' False.
                    Return ReturnCodes.S_PART
                End If
            Else
                'couldn't connect with adaptor - badly configured or missing
                GPIBAccess.Exit()
                Debug("Open: error")
                Return ReturnCodes.S_ERROR
            End If
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Debug("Open: error")
            Return ReturnCodes.S_ERROR
        End Try

    End Function

    'check if a named device is connected
    Public Function Attached() As Boolean Implements Connection.Attached
        ' Both the board and the device must be open, so a board-only Open (S_PART) reports False.
        If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then Return True
        Return False
    End Function

    'close a device
    Public Function Close() As Boolean Implements Connection.Close
        Debug("Close")
        If GpibBoard IsNot Nothing Then GpibBoard.Dispose()
        GpibBoard = Nothing
        If GpibDevice IsNot Nothing Then GpibDevice.Dispose()
        GpibDevice = Nothing

        Debug("Close done")
        Return True
    End Function

    'overloaded dispose funtion
    Private Sub Dispose(ByVal disposing As Boolean)
        ' Dispose(False) does nothing, and there is no finalizer.
        If disposing Then
            Close()
        End If
    End Sub

    'basic dispose method
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub


    'This is a composite function that first checks the 
    'device status with Check(), then sends a message to it and waits
    'for the response.
    Public Function Query(ByVal str As String) As String Implements Connection.Query
        Dim error_message As String = ""
        Dim lockflag As Boolean = False
        Dim reply As String = ""

        ' Check takes and releases the shared lock itself, so it must finish before this method's
        ' TryEnter. Strings starting with "*" skip that pre-check.
        Debug("Query")

        If str = "" Then
            Debug("Query: null string")
            Return "Error: null string"
        End If

        'if we are not in a Check() command but there are unresolved errors or other status
        'then return the error message
        If Not str.StartsWith("*") AndAlso Not Check(error_message) Then
            Debug("Query: check failed, sleeping..")
            If error_message = "GPIB bus error" Then
                Threading.Thread.Sleep(10)
            Else
                Threading.Thread.Sleep(10)
            End If

            Return error_message
        End If

        'if we are in a Check() command, or there is no serial polling service or SRQ from Check()
        'then we do the message
        'by insisting we get a reply from Check() we can catch firmware errors that
        'would otherwise cause a hang in the query operation.

        Try
            'sanity check
            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                Debug("Query: unconnected")
                Return "Error: not connected"
            End If

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Debug("Query: lock failed")
                Return "Error: device in use"
            End If

            'write the data (process formatting codes, add terinator)
            Debug("Query: send: " + str)
            GpibDevice.Write(unformatstr(str))

            'wait for data...
            Dim arr As Byte() = GpibDevice.ReadByteArray()
            reply = System.Text.Encoding.ASCII.GetString(arr)

            'process format codes
            reply = formatstr(reply)
            Debug("Query: recv: " + reply)

            GPIBAccess.Exit()
            Debug("Query done")
            Return reply

        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Debug("Query: error:" + ex.Message)
            Return "Error: " + ex.Message
        End Try

    End Function

    'Send a string to the device (no response)
    Public Function Command(ByVal str As String) As String Implements Connection.Command
        Dim lockflag As Boolean = False
        Debug("Command")

        Try

            'sanity check
            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                Debug("Command: unconnected")
                Return "Error: not connected"
            End If

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Debug("Command: lock failed")
                Return "Error: device in use"
            End If

            'process format codes and send the string
            Debug("Command: send: " + str)
            GpibDevice.Write(unformatstr(str))
            ' Brief pause, then a serial poll. If the instrument set MAV, its reply is read and
            ' returned here; otherwise the result is an empty string.
            Threading.Thread.Sleep(1)

            'wait a little for SRQ
            PollFlags = GpibDevice.SerialPoll()
            str = ""

            If (PollFlags And SerialPollFlags.MessagePresent) Then
                str = GpibDevice.ReadString()
                str = formatstr(str)
                Debug("Command: recv: " + str)
            End If

            GPIBAccess.Exit()
            Debug("Command done")
            Return str
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Debug("Command: error: " + ex.Message)
            Return "Error: " + ex.Message
        End Try
    End Function

    'Device-specific clear message - this stops the current procedure
    Public Function DeviceClear() As String Implements Connection.DeviceClear
        Dim lockflag As Boolean = False
        Debug("DeviceClear")

        Try

            'sanity check
            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                Debug("DeviceClear: unconnected")
                Return "Error: not connected"
            End If

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Debug("DeviceClear: lock failed")
                Return "Error: device in use"
            End If

            'actually do it
            GpibDevice.Clear()
            GPIBAccess.Exit()
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Debug("DeviceClear: error: " + ex.Message)
            Return "Error: " + ex.Message
        End Try
        Debug("DeviceClear done")
        Return ""
    End Function

    'Take control of the GPIB devices and make it controller in charge
    Public Function InterfaceClear() As String Implements Connection.InterfaceClear
        Dim lockflag As Boolean = False
        Debug("InterfaceClear")

        Try

            'sanity check
            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                Debug("DeviceClear: unconnected")
                Return "Error: not connected"
            End If

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Debug("DeviceClear: lock failed")
                Return "Error: device in use"
            End If

            'actually do it
            GpibBoard.SendInterfaceClear()
            GPIBAccess.Exit()
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Debug("DeviceClear: error: " + ex.Message)
            Return "Error: " + ex.Message
        End Try
        Return ""

    End Function

    'return non-interrupt status string 
    Public Function Status() As String Implements Connection.Status
        Dim status_message As String = ""
        Dim lockflag As Boolean = False

        If GpibBoard Is Nothing Then Return "Error: No Adaptor"

        Try
            'sanity check
            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                Return "Error: not connected"
            End If

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Return "Error: device in use"
            End If

            'get status from adaptor
            Dim stat As Int32 = CInt(GpibBoard.GetCurrentStatus())
            GPIBAccess.Exit()

            'decode
            If (stat And GpibStatusFlags.Attention) <> 0 Then status_message = status_message + "ATN " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.ControllerInCharge) <> 0 Then status_message = status_message + "CIC " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.DeviceClear) <> 0 Then status_message = status_message + "DCL " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.DeviceServiceRequest) <> 0 Then status_message = status_message + "DSRQ " Else status_message = status_message + ".    "
            If (stat And GpibStatusFlags.DeviceTrigger) <> 0 Then status_message = status_message + "TRIG " Else status_message = status_message + ".    "
            If (stat And GpibStatusFlags.[End]) <> 0 Then status_message = status_message + "END " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.[Error]) <> 0 Then status_message = status_message + "ERR " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.IOComplete) <> 0 Then status_message = status_message + "IOC " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.Listener) <> 0 Then status_message = status_message + "LAD " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.Lockout) <> 0 Then status_message = status_message + "LOC " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.None) <> 0 Then status_message = status_message + "NONE " Else status_message = status_message + ".    "
            If (stat And GpibStatusFlags.Remote) <> 0 Then status_message = status_message + "REM " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.ServiceRequest) <> 0 Then status_message = status_message + "SRQ " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.Talker) <> 0 Then status_message = status_message + "TAD " Else status_message = status_message + ".   "
            If (stat And GpibStatusFlags.Timeout) <> 0 Then status_message = status_message + "TOUT " Else status_message = status_message + ".    "

            Return status_message
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Return "Error: " + ex.Message
        End Try

    End Function

    'GPIB trigger
    Public Function Trigger() As String Implements Connection.Trigger
        Dim lockflag As Boolean = False


        If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
        Else
            Return "Error: not connected"
        End If

        GPIBAccess.TryEnter(locktimeout, lockflag)
        If lockflag = False Then
            Return "Error: device in use"
        End If

        Try
            GpibDevice.Trigger()
            GPIBAccess.Exit()
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Return "Error: " + ex.Message
        End Try
        Return "TRIGGER OK"
    End Function

    Public Function SerialPoll() As String Implements Connection.SerialPoll
        Dim stb As SerialPollFlags
        Dim status_message As String = "STB: "
        Dim lockflag As Boolean = False
        Try
            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                Return "Error: not connected"
            End If

            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Return "Error: device in use"
            End If

            stb = GpibDevice.SerialPoll()
            GPIBAccess.Exit()
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Return ex.Message
        End Try
        ' Decoded after the lock is released. On an exception the bare exception message is
        ' returned, without the "Error: " prefix.
        If (stb And SerialPollFlags.Condition0) <> 0 Then status_message += "B0 " Else status_message += "-- "
        If (stb And SerialPollFlags.Condition1) <> 0 Then status_message += "B1 " Else status_message += "-- "
        If (stb And SerialPollFlags.Condition2) <> 0 Then status_message += "B2 " Else status_message += "-- "
        If (stb And SerialPollFlags.Condition3) <> 0 Then status_message += "B3 " Else status_message += "-- "
        If (stb And SerialPollFlags.MessagePresent) Then status_message += "MAV " Else status_message += "--- "
        If (stb And SerialPollFlags.EventStatus) Then status_message += "ESR " Else status_message += "--- "
        If (stb And SerialPollFlags.MasterSummary) Then status_message += "RQS " Else status_message += "--- "
        If (stb And SerialPollFlags.Condition7) Then status_message += "B7 " Else status_message += "-- "
        status_message += ":"
        Return status_message
    End Function

    Public ReadOnly Property MessageAvailable() As Boolean Implements Connection.MessageAvailable
        Get
            Dim lockflag As Boolean = False
            Try
                If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
                Else
                    Return False
                End If

                GPIBAccess.TryEnter(locktimeout, lockflag)
                If lockflag = False Then
                    Return False
                End If

                PollFlags = GpibDevice.SerialPoll()
                GPIBAccess.Exit()
                ' A busy lock, a missing connection and any exception all read as False, the same
                ' as no message waiting.
                If (PollFlags And SerialPollFlags.MessagePresent) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                If lockflag = True Then GPIBAccess.Exit()
                Return False
            End Try
        End Get
    End Property

    Public Function Wait() As Boolean Implements Connection.Wait
        Dim lockflag As Boolean = False

        'easy exit
        If GpibDevice Is Nothing Then Return False

        Try
            'sanity check
            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                Return "Error: not connected"
            End If

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                Return "Error: device in use"
            End If

            ' Not binds tighter than And, so the test below is (Not PollFlags) And MessagePresent.
            ' It is nonzero only when MAV is clear, and when MAV is already set the whole wait is
            ' skipped.
            PollFlags = GpibDevice.SerialPoll()
            'exit as soon as we see MAV goes high
            If (Not PollFlags And SerialPollFlags.MessagePresent) Then

                ' waitSrq is True only after SerialPollEnable(True). WaitForSrq blocks while this
                ' method holds the lock.
                If waitSrq Then
                    Try
                        'wait for the GPIB board to register that the device has driven SRQ
                        '(if MAV) goes true.
                        'if we don't see the line change, WaitForSrq will throw a GpibException
                        If GpibBoard.WaitForSrq() = False Then
                            GPIBAccess.Exit()
                            Return False
                        End If

                    Catch ex As GpibException
                        'catch the GpibBoard exception. Should be "did not detect SRQ in time", which
                        'typically happens when the connection is too fast
                        'so do nothing here; the polling loop below either sees MAV go True
                        'or fails
                    Finally
                        'ensure the serialPollService callback has occured.
                        PollFlags = GpibDevice.SerialPoll()
                    End Try
                End If

                ' Up to 1000 polls with a 1 ms sleep each, so at least about one second before
                ' giving up. The lock is held the whole time, so other callers waiting locktimeout
                ' (1000 ms) can get "device in use".
                For i As Integer = 1000 To 1 Step -1
                    System.Threading.Thread.Sleep(1)
                    PollFlags = GpibDevice.SerialPoll()
                    If (PollFlags And SerialPollFlags.MessagePresent) Then Exit For
                Next

            End If

            GPIBAccess.Exit()
            Return CBool(PollFlags And SerialPollFlags.MessagePresent)
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
            Return False
        End Try

    End Function

    'this function reads status words and clears any error
    '
    Public Function Check(ByRef error_message As String) As Boolean Implements Connection.Check

        Dim SynthError As Boolean = False
        Dim lockflag As Boolean = False

        Dim ques As Integer

        Try

            If GpibDevice IsNot Nothing And GpibBoard IsNot Nothing Then
            Else
                error_message = "Error: not connected"
                Return False
            End If

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then
                error_message = "Error: device in use"
                Return False
            End If

            'check the status byte
            PollFlags = GpibDevice.SerialPoll()

            error_message = ""

            'extract any errors from the underlying device
            If (PollFlags And SerialPollFlags.EventStatus) <> 0 Then
                GpibDevice.Write(unformatstr("*ESR?\n"))
                message = formatstr(GpibDevice.ReadString())
                If (message = "Time limit exceeded to complete operation.") Then
                    error_message = message
                    SynthError = True
                Else

                    Dim ESR As Integer = Integer.Parse(message)

                    ' 60 = 32 + 16 + 8 + 4, the four ESR bits tested below. Other ESR bits leave
                    ' error_message empty. Execution Error (16) is reported but does not set
                    ' SynthError.
                    If (ESR And 60) <> 0 Then
                        If (ESR And 32) <> 0 Then
                            error_message = error_message + "Command Error : "
                            SynthError = True
                        End If
                        If (ESR And 16) <> 0 Then
                            error_message = error_message + "Execution Error : "
                        End If
                        If (ESR And 8) <> 0 Then
                            error_message = error_message + "Device Dependant Error : "
                            SynthError = True
                        End If
                        If (ESR And 4) <> 0 Then
                            error_message = error_message + "Query Error : "
                            SynthError = True
                        End If
                        ' Drain the instrument error queue, stopping at a reply that starts with
                        ' "0", contains "Error", or equals "Not Implemented". Any reply not
                        ' starting with "0," marks the check as failed.
                        Do
                            GpibDevice.Write(unformatstr("SYST:ERR?\n"))
                            message = formatstr(GpibDevice.ReadString())
                            If (Not message.StartsWith("0,")) Then SynthError = True
                            error_message = error_message + message + vbCrLf
                        Loop Until message.StartsWith("0") Or message.Contains("Error") Or message = "Not Implemented"

                    End If
                End If
            End If

            'do we have a questionable status flag?  collect the subsystem varients as well
            If (PollFlags And SerialPollFlags.Condition3) <> 0 Then
                ' Three queries joined by ";" go out as one write and come back through a single
                ' ReadString.
                GpibDevice.Write(unformatstr("STAT:QUES:EVENT?" + ";VOLT:EVENT?" + ";STAT:QUES:FREQ:EVENT?" + "\n"))
                message = formatstr(GpibDevice.ReadString())
                error_message = error_message + "Ques. Events = " + message
                Try
                    ' The joined reply holds the three answers separated by ";"; the first is the
                    ' questionable event register.
                    ques = Integer.Parse(message.Split(";"c)(0))
                Catch ex As Exception

                End Try
                ' ques keeps 0 when the reply above did not parse, which skips this block.
                If (ques And 1) <> 0 Then
                    GpibDevice.Write(unformatstr("STAT:QUES:VOLT:COND?"))
                    message = formatstr(GpibDevice.ReadString())
                    Dim cond As Integer = Integer.Parse(message)
                    ' The low byte is reported as channel 1 and everything above bit 7 as channel
                    ' 2, e.g. ques = 515 (&H203) gives 3 and 2.
                    Dim ch1 As Integer = ques And &HFF
                    Dim ch2 As Integer = ques >> 8
                    error_message = error_message + "Ques. Status Volt Ch1 = " + ch1.ToString() + vbCrLf
                    error_message = error_message + "Ques. Status Volt Ch2 = " + ch2.ToString() + vbCrLf
                    ' + binds tighter than And, so this tests cond And 14.
                    If (cond And 2 + 4 + 8) <> 0 Then error_message = error_message + "Measured value ch1 invalid" + vbCrLf
                End If
            End If

            ' Both paths release the lock before returning; the Boolean carries the result, and a
            ' failed check hands back the error text collected above.
            If SynthError = False Then
                GPIBAccess.Exit()
                error_message = ""
                Return True
            Else
                GPIBAccess.Exit()
                Return False
            End If

        Catch ex As Exception

            error_message = ex.Message
            If lockflag = True Then
                Try
                    GPIBAccess.Exit()
                Catch exx As Exception
                End Try
            End If
            Return False
        End Try
    End Function


    'Tell a listener to send a service request when it has data
    '(support not currently complete!)
    Public Sub SerialPollEnable(ByVal enabled As Boolean) Implements Connection.SerialPollEnable
        Dim lockflag As Boolean = False

        Try
            'sanity check
            If GpibDevice Is Nothing Or GpibBoard Is Nothing Then Exit Sub

            'access the GPIB
            GPIBAccess.TryEnter(locktimeout, lockflag)
            If lockflag = False Then Exit Sub

            If enabled Then
                ' *ese 60 enables the same four ESR bits that Check decodes.
                Write("*ese 60;*sre 120;*pre 4")
                Dim addr As New Address(GpibDevice.PrimaryAddress)

                'config board parallel poll transmitter
                GpibBoard.ParallelPollConfigure(address:=addr _
                    , pollLine:=4 _
                    , options:=1)

                'Send loadByte
                GpibBoard.SendCommands(New Byte() {24})

                'fire serialPollService(). Set the Notify in the Listener

                GpibDevice.Notify(GpibStatusFlags.DeviceServiceRequest _
                    , New NotifyCallback(AddressOf Me.serialPollService) _
                    , 0)
                GPIBAccess.Exit()
                ' Set only after the board is configured and the lock released. Wait reads it to
                ' decide whether to block on WaitForSrq.
                waitSrq = True
            Else
                Write("*ese 0;*sre 0;*pre 0")
                GpibBoard.ParallelPollUnconfigure()
                GPIBAccess.Exit()
                waitSrq = False
            End If
        Catch ex As Exception
            If lockflag = True Then GPIBAccess.Exit()
        End Try
    End Sub

End Class
End Namespace
