' Wraps a System.IO.Ports serial port as a Connection for an instrument reached over RS422. Open
' configures the port, and Query, QueryEx and Command then each take one exchange under a single
' SemaphoreSlim, so calls from different threads run one at a time. Text calls flush stale input,
' write a line and read a line back. QueryEx instead sends a byte frame with escapes and a
' checksum. Failures come back as strings starting with "Error" or as empty arrays, not as
' exceptions, and the status helpers build on Query("*STB?").
Imports System.IO.Ports
Imports System.Text
Imports System.Threading

Namespace Sydelin
Public Class RS422Connection
    Inherits Connection

    Private port_obj As SerialPort
    ''' <summary>
    ''' Cached connection state; Attached clears it whenever the SerialPort is missing or no longer
    ''' open.
    ''' </summary>
    Private port_open As Boolean
    Private port_name As String
    ''' <summary>
    ''' Holds the last string sent, and is used only in the debug output when leftover input gets
    ''' flushed.
    ''' </summary>
    Private prev_str As String
    ''' <summary>
    ''' Lets only one caller use the port at a time. Every wait on it gives up after thread_timeout
    ''' milliseconds.
    ''' </summary>
    Private thread_lock As New SemaphoreSlim(1)
    Private thread_timeout As Integer = 1000
    Private debug_on As Boolean = True
    ''' <summary>
    ''' Hash of the thread that last used the port. A change of caller thread brings in a 100 ms
    ''' pause before the next exchange.
    ''' </summary>
    Private last_thread_hash As Integer = 0

    Private Const ASCII_CR As Byte = &HD
    Private Const ASCII_LF As Byte = &HA
    Private Const MAX_PKT_STR As Integer = 64

    Sub Debug(s As String)
        If debug_on Then
            Console.WriteLine(Thread.CurrentThread.Name & ":RS422:" & s)
        End If
    End Sub

    ''' <summary>
    ''' Formats the low bytes*2 nibbles of input as uppercase hex, filling temp from index 7
    ''' downward. For input &amp;H3C with bytes 1, "C" lands in temp(7) and "3" in temp(6), and
    ''' Substring(6, 2) returns "3C". The layout allows bytes values from 1 to 4.
    ''' </summary>
    Private Function HexToString(input As UInt32, bytes As Integer) As String
        Dim temp(9) As Char
        Dim tempVal As Byte
        Dim i As Integer

        For i = 0 To 9
            temp(i) = "0"
        Next i

        For i = 0 To (bytes * 2 - 1)
            tempVal = input And &HFUL
            If (tempVal <= 9) Then
                temp(7 - i) = Chr(tempVal + &H30)
            Else
                temp(7 - i) = Chr(tempVal + &H41US - 10US)
            End If
            input = input >> 4
        Next i

        temp(9) = Nothing

        Dim s As String = New String(temp)
        Return s.Substring(8 - bytes * 2, bytes * 2)
    End Function

    ''' <summary>
    ''' Returns the system's serial port names, growing the array by one per name. It returns an
    ''' empty array when there are none. It continues even if the lock wait times out and releases
    ''' only a lock it took.
    ''' </summary>
    Function Enumerate() As String()
        Dim strs(-1) As String
        Dim index As Integer = 0

        Dim port_str As String
        Debug("Enumerate:")
        Cursor.Current = Cursors.WaitCursor
        Dim locked As Boolean = thread_lock.Wait(thread_timeout)
        For Each port_str In My.Computer.Ports.SerialPortNames
            Debug("Found port:" & port_str)
            ReDim Preserve strs(index)
            strs(index) = port_str
            index += 1
        Next
        Cursor.Current = Cursors.Default
        If locked Then thread_lock.Release()
        Debug("Enumerate done")
        Return strs
    End Function

    ''' <summary>
    ''' Always closes any previous port first. Close takes the lock itself, so the lock must be
    ''' acquired only after it returns.
    ''' </summary>
    Function Open(device As String) As ReturnCodes
        Debug("Open: " & device)
        Close()

        If Not thread_lock.Wait(thread_timeout) Then Return ReturnCodes.S_ERROR

        Try
            ' The settings are fixed at 38400 baud, 8 data bits, no parity and one stop bit.
            ' RTS/CTS handshaking is set once the port is open.
            port_obj = New SerialPort(device, 38400, Parity.None, 8, StopBits.One)
            port_obj.Open()
            port_obj.Handshake = Handshake.RequestToSend
            port_name = device
            port_open = True
            Debug("Open done")
        Catch ex As Exception
            Debug("Open: Failed: " & ex.Message)
            port_open = False
        End Try
        thread_lock.Release()

        If port_open Then Return ReturnCodes.S_FULL
        Return ReturnCodes.S_ERROR
    End Function

    Function Close() As Boolean
        Debug("Close:")
        ' Query and Command call Close while they hold the lock; the wait then fails after the
        ' timeout, the port is closed anyway, and only a lock taken here is released.
        Dim locked As Boolean = thread_lock.Wait(thread_timeout)

        If port_obj IsNot Nothing Then
            Debug("Close: closing and disposing")
            If port_obj.IsOpen Then port_obj.Close()
            port_obj.Dispose()
        Else
            Debug("Close: not open")
        End If
        port_open = False
        If locked Then thread_lock.Release()
        Debug("Close: done")
        Return True
    End Function

    ''' <summary>
    ''' Reports the cached flag, but first drops it if the port object is gone or was closed
    ''' underneath.
    ''' </summary>
    Function Attached() As Boolean
        If port_obj Is Nothing OrElse Not port_obj.IsOpen Then
            port_open = False
        End If
        Return port_open
    End Function

    ''' <summary>
    ''' Returns the trimmed reply line, or an "Error: ..." string. SerialPoll and MessageAvailable
    ''' tell errors apart from replies by this prefix or by a failed parse.
    ''' </summary>
    Function Query(str As String) As String
        Dim response_str As String
        If str = "" Then
            Debug("Query: Error: empty string")
            Return "Error: empty string"
        End If

        If Not thread_lock.Wait(thread_timeout) Then
            Debug("Query: Error: timeout waiting for lock")
            Return "Error: timeout waiting for lock"
        End If

        If Not Attached() Then
            thread_lock.Release()
            Debug("Query: Error: comms not connected")
            Return "Error: comms not connected"
        End If

        If last_thread_hash <> Thread.CurrentThread.GetHashCode Then
            Debug("Query: Thread switch, waiting for SerialPort to sort itself out..")
            last_thread_hash = Thread.CurrentThread.GetHashCode
            Dim did_snooze As Boolean = False
            ' Repeats the 100 ms sleep until one whole sleep completes without being interrupted,
            ' so the pause is never cut short.
            Do
                Try
                    Thread.Sleep(100)
                    did_snooze = True
                Catch ex As ThreadInterruptedException
                    did_snooze = False
                End Try
            Loop Until did_snooze = True
        End If

        Try
            'should wait here instead of thowing exception as that may put the com port into a dirty state
            If Not port_obj.CtsHolding Then
                Thread.Sleep(100)
                If Not port_obj.CtsHolding Then
                    thread_lock.Release()
                    Debug("Query: Error: comms timeout")
                    Return "Error: comms timeout"
                End If
            End If

            ' Discards unsolicited or late bytes, sleeping 100 ms after each read, until no more
            ' arrive. That way the reply read below belongs to this command.
            While port_obj.BytesToRead <> 0
                response_str = port_obj.ReadExisting()
                Debug("Query: Flushed: " & response_str)
                Debug("Query: Prev str:" & prev_str)
                Thread.Sleep(100)
            End While

            Debug("Query: Sending: " & str)
            port_obj.WriteLine(str)

            port_obj.ReadTimeout = 1000
            ' WriteLine and ReadLine use the port's NewLine. A TimeoutException after 1000 ms is
            ' reported as a comms timeout, and any other exception closes the port.
            response_str = port_obj.ReadLine()
            response_str = response_str.Trim()
            Debug("Query response: " & response_str)
        Catch tmo_ex As TimeoutException
            Debug("Query: Rx Timeout")
            response_str = "Error: comms timeout"
        Catch thread_interrupt_ex As ThreadInterruptedException
            Debug("Query: Rx exception: " & thread_interrupt_ex.Message)
            response_str = "Error: comms timeout"
        Catch ex As Exception
            Debug("Query: Rx exception: " & ex.Message)
            Close()
            response_str = "Error: comms failure"
        End Try

        prev_str = str
        thread_lock.Release()
        Return response_str
    End Function

    ''' <summary>
    ''' Exchanges binary frames. A frame is two &amp;H0F start bytes, then the payload and a
    ''' checksum byte, then &amp;H04. Any &amp;H04, &amp;H05 or &amp;H0F inside payload or checksum
    ''' is preceded by &amp;H05. It returns the received payload with its checksum byte, or an empty
    ''' array on any error. A worst-case, fully escaped frame of 531 bytes holds 263 payload bytes.
    ''' </summary>
    Function QueryEx(send_data() As Byte) As Byte()
        Const DataSize = 531
        Dim send_pkt(DataSize - 1) As Byte
        Dim rx_data(DataSize - 1) As Byte
        Dim rx_pkt(DataSize - 1) As Byte
        Dim rx_data_length As Integer
        Dim idx As Integer
        Dim value As Integer
        Dim tmp As Byte
        Dim s As String
        If send_data.Length = 0 Then
            Debug("QueryEx: Error: empty send data")
            ReDim rx_data(-1)
            Return rx_data
        End If

        If Not thread_lock.Wait(thread_timeout) Then
            Debug("QueryEx: Error: timeout waiting for lock")
            ReDim rx_data(-1)
            Return rx_data
        End If

        If Not Attached() Then
            thread_lock.Release()
            Debug("QueryEx: Error: comms not connected")
            ReDim rx_data(-1)
            Return rx_data
        End If

        If last_thread_hash <> Thread.CurrentThread.GetHashCode Then
            Debug("Thread switch, waiting for SerialPort to sort itself out..")
            last_thread_hash = Thread.CurrentThread.GetHashCode
            Try
                Thread.Sleep(100)
            Catch thread_interrupt_ex As ThreadInterruptedException
            End Try
        End If

        Dim old_newline As String = port_obj.NewLine
        Try
            ' Unread input is dropped here so the receive loop sees only the reply to this frame.
            port_obj.DiscardInBuffer()

            idx = 0
            value = 0
            send_pkt(idx) = &HF
            idx += 1
            send_pkt(idx) = &HF
            idx += 1
            For Each tmp In send_data
                If tmp = &H4 OrElse tmp = &H5 OrElse tmp = &HF Then
                    send_pkt(idx) = &H5
                    idx += 1
                    send_pkt(idx) = tmp
                    idx += 1
                Else
                    send_pkt(idx) = tmp
                    idx += 1
                End If
                value += tmp
            Next
            ' Two's complement of the byte sum, so that payload plus checksum sums to zero mod
            ' 256. For payload 01 02 the sum is 3 and the checksum is &HFD, giving the frame 0F 0F
            ' 01 02 FD 04.
            value = (-value) And &HFF
            If value = &H4 OrElse value = &H5 OrElse value = &HF Then
                send_pkt(idx) = &H5
                idx += 1
                send_pkt(idx) = value
                idx += 1
            Else
                send_pkt(idx) = value
                idx += 1
            End If

            send_pkt(idx) = &H4
            idx += 1

            ' NewLine is saved before the Try and restored after it on every path. The frame bytes
            ' themselves go straight to BaseStream.
            port_obj.NewLine = ChrW(&H4)
            For i As Integer = 0 To idx - 1
                port_obj.BaseStream.WriteByte(send_pkt(i))
            Next
            s = "QueryEx: Sent data: "
            For Each tmp In send_data
                s &= HexToString(tmp, 1) & " "
            Next
            Debug(s)
            port_obj.ReadTimeout = 1000
            port_obj.Encoding = Encoding.GetEncoding(1252)
            rx_data_length = 0
            value = 0
            ' Decodes the reply with the same rules: &H0F is skipped, &H04 ends the frame, and
            ' &H05 takes the next byte literally, even if it is &H04. Every stored byte is added
            ' to value, including the checksum byte.
            Do
                tmp = port_obj.ReadByte()
                If tmp = &HF Then
                    'ignore
                ElseIf tmp = &H4 Then
                    Exit Do
                ElseIf tmp = &H5 Then
                    tmp = port_obj.ReadByte()
                    rx_data(rx_data_length) = tmp
                    value += tmp
                    rx_data_length += 1
                Else
                    rx_data(rx_data_length) = tmp
                    value += tmp
                    rx_data_length += 1
                End If
            Loop
            s = "QueryEx: Received data: "
            For i As Integer = 0 To rx_data_length - 1
                s &= HexToString(rx_data(i), 1) & " "
            Next
            Debug(s)

            ' A valid reply leaves value at zero mod 256. On a mismatch the length is set to zero,
            ' so the ReDim below yields an empty array.
            If (value And &HFF) <> 0 Then
                Debug("QueryEx: Error: bad checksum (" & value & " !=0 )")
                ReDim rx_data(-1)
                rx_data_length = 0
            End If
            ' Trims the buffer to the decoded length. The checksum byte stays as the last element.
            ReDim Preserve rx_data(rx_data_length - 1)
        Catch tmo_ex As TimeoutException
            port_obj.ReadExisting()
            Debug("QueryEx: Error: comms timeout")
            ReDim rx_data(-1)
        Catch thread_interrupt_ex As ThreadInterruptedException
            Debug("QueryEx: Error: comms timeout")
            ReDim rx_data(-1)
        Catch ex As Exception
            Debug("QueryEx: Error: comms failure")
            ReDim rx_data(-1)
        End Try
        port_obj.NewLine = old_newline

        thread_lock.Release()
        Return rx_data
    End Function

    ''' <summary>
    ''' Like Query, but the reply wait is only 100 ms and a timeout returns "". Commands that send
    ''' no reply are not treated as errors. The reply is returned untrimmed.
    ''' </summary>
    Function Command(str As String) As String
        Dim response_str As String
        Debug("Command: " & str)

        If Not thread_lock.Wait(thread_timeout) Then
            Debug("Command: Error: timeout waiting for lock")
            Return "Error: timeout waiting for lock"
        End If

        If Not Attached() Then
            thread_lock.Release()
            Debug("Command: Error: comms not connected")
            Return "Error: comms not connected"
        End If

        Try
            'should wait here instead of thowing exception as that may put the com port into a dirty state
            If Not port_obj.CtsHolding Then
                Thread.Sleep(100)
                If Not port_obj.CtsHolding Then
                    thread_lock.Release()
                    Debug("Command: Error: comms timeout")
                    Return "Error: comms timeout"
                End If
            End If

            While port_obj.BytesToRead <> 0
                response_str = port_obj.ReadExisting()
                Debug("Command: Flushed: " & response_str)
                Debug("Command: Prev str:" & prev_str)
                Thread.Sleep(100)
            End While

            port_obj.WriteLine(str)
            response_str = ""
            port_obj.ReadTimeout = 100
            response_str = port_obj.ReadLine()
        Catch tmo_ex As TimeoutException
            response_str = ""
        Catch ex As Exception
            Close()
            response_str = "Error: comms failure"
        End Try

        prev_str = str
        thread_lock.Release()
        Debug("Command done")
        Return response_str
    End Function

    ReadOnly Property MessageAvailable() As Boolean
        Get
            ' Bit &H10 of the status byte is the one SerialPoll labels MAV. Any reply that does
            ' not parse as an integer, including error strings, gives False.
            Dim res_str As String = Query("*STB?")
            Dim res As Integer
            Try
                res = Integer.Parse(res_str)
            Catch ex As Exception
                Return False
            End Try
            If (res And &H10) Then Return True
            Return False
        End Get
    End Property

    Function Wait() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Polls CTS every 10 ms without taking the lock. CTS is checked at least once, even when the
    ''' timeout is zero. With 25 ms it is checked at remaining values 25, 15, 5 and -5.
    ''' </summary>
    Function WaitHandshake(ms_timeout As Integer) As Boolean
        Dim remaining As Integer = ms_timeout
        Do
            If port_obj.CtsHolding Then Return True
            If remaining <= 0 Then Exit Do
            Thread.Sleep(10)
            remaining -= 10
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when the port is attached and holds no unread bytes. Any bytes found are
    ''' drained into error_message and the call returns False.
    ''' </summary>
    Function Check(ByRef error_message As String) As Boolean
        error_message = ""
        Debug("Check: ")
        If Not Attached() Then
            error_message = "Error: not connected"
            Debug("Check: " & error_message)
            Return False
        End If

        If Not thread_lock.Wait(thread_timeout) Then
            error_message = "Error: timeout waiting for lock"
            Debug("Check: " & error_message)
            Return False
        End If

        ' Same thread-switch pause as QueryEx: a single 100 ms sleep whose interruption is
        ' ignored.
        If last_thread_hash <> Thread.CurrentThread.GetHashCode Then
            Debug("Thread switch, waiting for SerialPort to sort itself out..")
            last_thread_hash = Thread.CurrentThread.GetHashCode
            Try
                Thread.Sleep(100)
            Catch thread_interrupt_ex As ThreadInterruptedException
            End Try
        End If

        Try
            If port_obj.BytesToRead Then
                error_message = port_obj.ReadExisting()
                thread_lock.Release()
                Debug("Check: Buffer: " & error_message)
                Return False
            End If
        Catch ex As TimeoutException
            error_message = "Error: timeout reading message"
            Debug("Check: " & error_message)
            Return False
        End Try

        thread_lock.Release()
        Debug("Check done")
        Return True
    End Function

    Sub SerialPollEnable(enabled As Boolean)
    End Sub

    ''' <summary>
    ''' Formats the *STB? status byte from bit 0 up to bit 7. Each set bit is shown by its label and
    ''' each clear bit by dashes. An error reply counts as zero. For a value of &amp;H50 the result
    ''' is "STB: -- -- -- -- MAV --- RQS -- :".
    ''' </summary>
    Function SerialPoll() As String
        Dim val As Integer
        Dim s As String = "STB: "

        Dim tmp As String = Query("*STB?")
        If Not tmp.StartsWith("Error") Then
            val = Integer.Parse(tmp)
        Else
            val = 0
        End If

        If val And 1 Then
            s &= "B0 "
        Else
            s &= "-- "
        End If
        If val And 2 Then
            s &= "B1 "
        Else
            s &= "-- "
        End If
        If val And 4 Then
            s &= "B2 "
        Else
            s &= "-- "
        End If
        If val And 8 Then
            s &= "B3 "
        Else
            s &= "-- "
        End If
        If val And &H10 Then
            s &= "MAV "
        Else
            s &= "--- "
        End If
        If val And &H20 Then
            s &= "ESR "
        Else
            s &= "--- "
        End If
        If val And &H40 Then
            s &= "RQS "
        Else
            s &= "--- "
        End If
        If val And &H80 Then
            s &= "B7 "
        Else
            s &= "-- "
        End If
        s &= ":"
        Return s
    End Function


    ''' <summary>
    ''' The GPIB-only operations below do nothing on this link and always return "Error: not GPIB".
    ''' </summary>
    Function DeviceClear() As String
        Return "Error: not GPIB"
    End Function

    Function InterfaceClear() As String
        Return "Error: not GPIB"
    End Function

    Function Status() As String
        Return "Error: not GPIB"
    End Function

    Function Trigger() As String
        Return "Error: not GPIB"
    End Function

End Class
End Namespace
