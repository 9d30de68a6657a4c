' Finds a USB device through SetupAPI by matching a hardware-ID substring, opens separate
' overlapped read and write handles on its interface path, and exchanges fixed 65-byte packets
' that carry short text commands and replies. Each packet has a 7-byte header: a zero byte, a
' protocol byte, a 16-bit sequence number, a length, and a 16-bit byte-sum checksum, all
' little-endian. Public Connection members serialise through a one-slot semaphore with a 1000 ms
' timeout. Open must succeed before Query or Command do anything. Query runs Flush, Write, Read in
' up to four rounds and accepts a reply only if it echoes the sequence number of the last Write.
' All overlapped calls share one pinned NativeOverlapped whose event is a single AutoResetEvent.
Imports System.Text
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports

Namespace Sydelin
''' <summary>
''' Expected use is construct, then Enumerate or Open, then any number of Query or Command calls,
''' then Close. The GPIB-only members answer with fixed error strings.
''' </summary>
Public Class USBConnection
    Implements Connection

    ''' <summary>
    ''' DevicePath is declared with one element, so this structure is never used to read the path.
    ''' CheckIfPresentAndGetUSBDevicePath reads the path straight from an unmanaged buffer instead.
    ''' </summary>
    Private Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        Public cbSize As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Public DevicePath() As Char
    End Structure
    ''' <summary>
    ''' cbSize must hold Marshal.SizeOf of this structure before each SetupDiEnumDeviceInterfaces
    ''' call, so the enumeration loop sets it on every pass.
    ''' </summary>
    Private Structure SP_DEVICE_INTERFACE_DATA
        Public cbSize As UInteger
        Public InterfaceClassGuid As Guid
        Public Flags As UInteger
        Public Reserved As IntPtr
    End Structure
    ''' <summary>
    ''' cbSize is set to Marshal.SizeOf before SetupDiEnumDeviceInfo fills the structure.
    ''' </summary>
    Private Structure SP_DEVINFO_DATA
        Public cbSize As UInteger
        Public ClassGuid As Guid
        Public DevInst As UInteger
        Public Reserved As IntPtr
    End Structure
    ''' <summary>
    ''' The two flags are ORed so the device list holds only present devices that expose interfaces
    ''' of InterfaceClassGuid.
    ''' </summary>
    Private Const DIGCF_PRESENT As UInteger = 2
    Private Const DIGCF_DEVICEINTERFACE As UInteger = 16

    Private Const FILE_ATTRIBUTE_NORMAL As Short = &H80
    Private Const INVALID_HANDLE_VALUE As Short = -1
    ''' <summary>
    ''' Each CreateFile in Open asks for one of these access bits, giving one write-only handle and
    ''' one read-only handle.
    ''' </summary>
    Private Const GENERIC_READ As UInteger = 2147483648
    Private Const GENERIC_WRITE As UInteger = 1073741824
    Private Const CREATE_NEW As UInteger = 1
    Private Const CREATE_ALWAYS As UInteger = 2
    Private Const OPEN_EXISTING As UInteger = 3
    Private Const FILE_SHARE_READ As UInteger = 1
    Private Const FILE_SHARE_WRITE As UInteger = 2
    ''' <summary>
    ''' With this flag, ReadFile and WriteFile can return False with ERROR_IO_PENDING and finish
    ''' later. Completion is signalled through the event in noverlapped.
    ''' </summary>
    Private Const FILE_FLAG_OVERLAPPED As UInteger = &H40000000

    Private Const WM_DEVICECHANGE As UInteger = &H219 '/* device change event      */
    Private Const DBT_DEVICEARRIVAL As UInteger = &H8000 ' /* system detected a new device        */
    Private Const DBT_DEVICEREMOVEPENDING As UInteger = &H8003 ' /* about to remove, still avail.       */
    Private Const DBT_DEVICEREMOVECOMPLETE As UInteger = &H8004 ' /* device is gone      */
    Private Const DBT_CONFIGCHANGED As UInteger = &H18 ' /* Current config changed */
    Private Const DBT_DEVTYP_DEVICEINTERFACE As UInteger = 5
    Private Const DEVICE_NOTIFY_WINDOW_HANDLE As UInteger = 0

    ''' <summary>
    ''' These codes are compared against Marshal.GetLastWin32Error after the SetupAPI and file
    ''' calls.
    ''' </summary>
    Private Const ERROR_SUCCESS As UInteger = 0
    Private Const ERROR_NO_MORE_ITEMS As UInteger = 259
    Private Const ERROR_IO_PENDING As UInteger = &H3E5

    Private Const ERROR_DEVICE_NOT_CONNECTED As UInteger = 1167
    Private Const ERROR_INVALID_USER_BUFFER As UInteger = 1784

    ''' <summary>
    ''' The hardware-ID property is a list of null-terminated strings. Only its first entry is
    ''' compared, because PtrToStringUni stops at the first null.
    ''' </summary>
    Private Const SPDRP_HARDWAREID As UInteger = 1

    ''' <summary>
    ''' This interface class is passed to both SetupDiGetClassDevs and SetupDiEnumDeviceInterfaces,
    ''' so only its members are searched.
    ''' </summary>
    Private InterfaceClassGuid As New System.Guid("4D1E55B2-F16F-11CF-88CB-001111000030")
    Private DeviceIDToFind As String = "Vid_04d8&Pid_003f"

    ''' <summary>
    ''' Attached() is True only when AttachedState is True and AttachedButBroken is False. Open and
    ''' Close are the places that set both flags.
    ''' </summary>
    Private AttachedState As Boolean = False
    Private AttachedButBroken As Boolean = False
    Private DetailedInterfaceDataStructure As New SP_DEVICE_INTERFACE_DETAIL_DATA()
    ''' <summary>
    ''' Both handles are opened overlapped on the same DevicePath. Write uses the write handle; Read
    ''' and Flush use the read handle.
    ''' </summary>
    Private ReadHandleToUSBDevice As Microsoft.Win32.SafeHandles.SafeFileHandle
    Private WriteHandleToUSBDevice As Microsoft.Win32.SafeHandles.SafeFileHandle
    Private DevicePath As String
    Private textEncoding As Encoding
    ''' <summary>
    ''' This is a one-element array so GCHandle can pin it and keep its address fixed for the kernel
    ''' while I/O is pending. Write, Read and Flush all share it.
    ''' </summary>
    Private noverlapped(0) As NativeOverlapped
    ''' <summary>
    ''' Because this is an AutoResetEvent, a successful WaitOne clears it again. Each completion
    ''' signal therefore satisfies exactly one wait.
    ''' </summary>
    Private iocomplete As WaitHandle
    Private iocompletesafe As Microsoft.Win32.SafeHandles.SafeWaitHandle
    ''' <summary>
    ''' The semaphore has an initial count of 1, so at most one of Open, Close, Query, Command or
    ''' Enumerate works with the handles at a time. threadtimeout bounds each wait for it.
    ''' </summary>
    Private threadlock As New System.Threading.SemaphoreSlim(1)
    Private threadtimeout As Integer
    Private pINBuffer As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' InBuffer is the managed copy of a received packet that Read parses. OutBuffer is the pinned
    ''' source for every WriteFile.
    ''' </summary>
    Private InBuffer(MAX_PKT_LENGTH - 1) As Byte
    Private OutBuffer(MAX_PKT_LENGTH - 1) As Byte

    ''' <summary>
    ''' A packet is 7 header bytes plus at most MAX_MSG_LENGTH text bytes, so 7 + 58 = 65 =
    ''' MAX_PKT_LENGTH.
    ''' </summary>
    Const MAX_PKT_LENGTH As Integer = 65
    Const MAX_MSG_LENGTH As Integer = 58

    ''' <summary>
    ''' These fields are not marshalled as a block. Write copies them into the packet byte by byte
    ''' in little-endian order.
    ''' </summary>
    Private Structure CommandPacket
        Dim protocol_version As Byte
        Dim sequence_number As UInt16
        Dim command_length As Byte
        Dim command_text() As Byte
        Dim command_checksum As UInt16
    End Structure
    ''' <summary>
    ''' Read fills this structure from InBuffer bytes 1 to 6 before validating the reply.
    ''' </summary>
    Private Structure ResponsePacket
        Dim protocol_version As Byte
        Dim sequence_number As UInt16
        Dim response_length As Byte
        Dim response_text() As Byte
        Dim response_checksum As UInt16
    End Structure
    Private cmd As CommandPacket
    Private resp As ResponsePacket
    ''' <summary>
    ''' Write increments this before every send and wraps from 65535 to 0, so the first packet after
    ''' construction carries 1. Read rejects any reply whose sequence number differs, so a late
    ''' answer to an earlier command is not taken as the current one.
    ''' </summary>
    Private sequence_num As UInt16 = 0
    ''' <summary>
    ''' Byte 1 of an outgoing packet is 1, and Read accepts only replies whose byte 1 is 2.
    ''' </summary>
    Const CMD_PROTOCOL_STDCMD As Integer = 1
    Const CMD_PROTOCOL_STDRESP As Integer = 2

    ''' <summary>
    ''' Prepares the shared I/O state once per object: the text encoding, the completion event wired
    ''' into noverlapped, the unmanaged read buffer, and the pinned overlapped structure and write
    ''' buffer.
    ''' </summary>
    Public Sub New()
        AttachedState = False
        AttachedButBroken = False

        ' Code page 1252 encodes each character as one byte, so Write can use str.Length as the
        ' byte count of the encoded text.
        textEncoding = Encoding.GetEncoding(1252)

        Try
            Me.iocomplete = New AutoResetEvent(False)
            iocompletesafe = Me.iocomplete.SafeWaitHandle
            Dim gotref As Boolean = False
            ' DangerousAddRef raises the handle's reference count. This keeps the raw handle
            ' stored in noverlapped valid for as long as the reference is held.
            iocompletesafe.DangerousAddRef(gotref)
            If gotref = False Then
                ' If the reference cannot be taken, the message box is followed by End, which
                ' terminates the whole application.
                MsgBox("Could not get an Event")
                End
            End If
            ' Every overlapped ReadFile and WriteFile signals this event on completion, which
            ' makes iocomplete.WaitOne the completion wait for both directions.
            noverlapped(0).EventHandle = iocompletesafe.DangerousGetHandle
        Catch ex As Exception
            MsgBox("Exception trying to add reference to iocomplete event \r\n" & ex.Message)
        End Try
        ' The value is in milliseconds and applies to every semaphore wait in the public members.
        threadtimeout = 1000

        ' Unmanaged memory is used because an overlapped ReadFile keeps writing into its buffer
        ' after the call returns, and a managed array is pinned only during the call. For the same
        ' reason the overlapped structure and the write buffer stay pinned for the life of this
        ' object.
        pINBuffer = Marshal.AllocHGlobal(MAX_PKT_LENGTH)
        ' Pinning keeps the overlapped structure at a fixed address, because the kernel writes its
        ' status fields after ReadFile or WriteFile has returned.
        GCHandle.Alloc(noverlapped, GCHandleType.Pinned)
        GCHandle.Alloc(OutBuffer, GCHandleType.Pinned)
    End Sub

    ''' <summary>
    ''' Walks the interfaces of InterfaceClassGuid by index and reads each device's hardware ID. On
    ''' the first match it fetches the interface detail and stores the path in DevicePath, then
    ''' returns True. A missing device, a failing call or any exception returns False and leaves
    ''' DevicePath unchanged.
    ''' </summary>
    Private Function CheckIfPresentAndGetUSBDevicePath() As Boolean
        ' Purpose:  Checks for the presence of the device and gets the devicepath to open it

        Dim success As Boolean
        Try
            Dim detailedInterfaceData As SP_DEVICE_INTERFACE_DETAIL_DATA = New SP_DEVICE_INTERFACE_DETAIL_DATA()
            Dim devInfoData As SP_DEVINFO_DATA = New SP_DEVINFO_DATA()

            Dim memberindex As UInteger = 0
            Dim writesize As UInteger = 0
            Dim count As UInteger
            Dim regtype As UInteger = 0
            Dim buffersize As UInteger = 0
            Dim ptrbuf As IntPtr = IntPtr.Zero
            Dim interfacedata As New SP_DEVICE_INTERFACE_DATA()
            Dim requiredsize As UInteger

            ' Both this text and each hardware ID are lower-cased before comparing, so the match
            ' ignores case. The text may appear anywhere inside the ID.
            Dim idToFind As String = "Vid_282e&Pid_0001"

            Dim hwid As String

            Dim i As UInteger = 0


            ' A zero result is taken as failure and ends the search before any enumeration.
            Dim mDeviceInfoSet As IntPtr = NativeMethods.SetupDiGetClassDevs(Me.InterfaceClassGuid, IntPtr.Zero, IntPtr.Zero, (DIGCF_DEVICEINTERFACE Or DIGCF_PRESENT))

            If (mDeviceInfoSet = IntPtr.Zero) Then
                success = False
                Return success
            End If

            Do
                ' Initialize the SP_DEVICE_INTERFACE_DATA structure
                interfacedata.cbSize = CType(Marshal.SizeOf(interfacedata), UInteger)

                ' Enumeration fails once memberindex passes the last interface in the set. This is
                ' the normal "no matching device" exit, and it destroys the list first.
                If Not (NativeMethods.SetupDiEnumDeviceInterfaces(mDeviceInfoSet, IntPtr.Zero, Me.InterfaceClassGuid, memberindex, interfacedata)) Then
                    Dim result As UInteger = CType(Marshal.GetLastWin32Error(), UInteger)
                    NativeMethods.SetupDiDestroyDeviceInfoList(mDeviceInfoSet)
                    success = False
                    Return success

                ElseIf (CType(Marshal.GetLastWin32Error(), UInteger)) = ERROR_NO_MORE_ITEMS Then
                    NativeMethods.SetupDiDestroyDeviceInfoList(mDeviceInfoSet)
                    success = False
                    Return success

                Else
                    ' Initialize the SP_DEVINFO_DATA structure
                    devInfoData.cbSize = CType(Marshal.SizeOf(devInfoData), UInteger)
                    ' The device-info element is fetched with the same memberindex as the
                    ' interface, so the hardware ID checked is that of the set's element at this
                    ' position.
                    NativeMethods.SetupDiEnumDeviceInfo(mDeviceInfoSet, memberindex, devInfoData)

                    'get the required size
                    NativeMethods.SetupDiGetDeviceRegistryProperty(mDeviceInfoSet, devInfoData, SPDRP_HARDWAREID, regtype, IntPtr.Zero, 0, buffersize)

                    ' Allocate the buffer
                    ptrbuf = Marshal.AllocHGlobal(CType(buffersize, IntPtr))

                    ' The preceding call, with a null buffer and size 0, only reports the needed
                    ' size in buffersize. This second call reads the property into a buffer of
                    ' exactly that size.
                    If Not (NativeMethods.SetupDiGetDeviceRegistryProperty(mDeviceInfoSet, devInfoData, SPDRP_HARDWAREID, regtype, ptrbuf, buffersize, requiredsize)) Then
                        ' A device whose hardware ID cannot be read is skipped.
                        Marshal.FreeHGlobal(ptrbuf)
                        memberindex += 1UI
                        Continue Do
                    Else
                        count = CType(Marshal.GetLastWin32Error(), UInteger)
                        ' The unmanaged buffer is released right after the string is copied, so
                        ' nothing from this device outlives the iteration.
                        hwid = Marshal.PtrToStringUni(ptrbuf)
                        Marshal.FreeHGlobal(ptrbuf)

                        hwid = hwid.ToLowerInvariant()
                        idToFind = idToFind.ToLowerInvariant()

                        ' The jump leaves the loop with interfacedata still describing the
                        ' matching interface, which both detail calls below depend on.
                        If hwid.Contains(idToFind) Then
                            'we found a new device
                            GoTo founddevice
                        End If
                        memberindex += 1UI
                        i += 1UI

                        ' i counts devices whose ID was read but did not match. The search gives
                        ' up after 10000000 of them.
                        If Not i = 10000000 Then
                            'continue the do loop
                        Else
                            'devicenotfound
                            success = False
                            Return success

                        End If

                    End If

                End If

            Loop

founddevice:


            ' Initialize the SP_DEVICE_INTERFACE_DETAIL_DATA structure

            detailedInterfaceData.cbSize = CType(Marshal.SizeOf(detailedInterfaceData), UInteger)
            ' Called with a null buffer, this only returns the required detail size in writesize.
            ' The buffer is then allocated at that size.
            NativeMethods.SetupDiGetDeviceInterfaceDetail(mDeviceInfoSet, interfacedata, IntPtr.Zero, 0, writesize, IntPtr.Zero)

            ' Allocate the buffer
            Dim ptrdetailedInterfaceData As IntPtr = IntPtr.Zero
            ptrdetailedInterfaceData = Marshal.AllocHGlobal(CType(writesize, IntPtr))

            Dim cb As Integer
            Dim ok As Boolean
            ' Try all possibilities of cbSize because it varies between XP and Vista
            For cb = 6 To 8 Step 2
                detailedInterfaceData.cbSize = CType(cb, UInteger)
                ' StructureToPtr writes the chosen cbSize into the first 4 bytes of the buffer,
                ' where the API checks it before filling in the path.
                Marshal.StructureToPtr(detailedInterfaceData, ptrdetailedInterfaceData, False)

                ok = NativeMethods.SetupDiGetDeviceInterfaceDetail(mDeviceInfoSet, interfacedata, ptrdetailedInterfaceData, writesize, IntPtr.Zero, IntPtr.Zero)
                If (ok) Then
                    ' Get the device path
                    Dim pdevicePathName As IntPtr = New IntPtr(ptrdetailedInterfaceData.ToInt64 + 4)
                    Me.DevicePath = Marshal.PtrToStringUni(pdevicePathName)

                    ' The device list and the detail buffer are freed on this success path and
                    ' again after the loop on the failure path.
                    NativeMethods.SetupDiDestroyDeviceInfoList(mDeviceInfoSet)
                    Marshal.FreeHGlobal(ptrdetailedInterfaceData)
                    success = True
                    Return success
                End If
            Next
            NativeMethods.SetupDiDestroyDeviceInfoList(mDeviceInfoSet)
            Marshal.FreeHGlobal(ptrdetailedInterfaceData)
            success = False

        Catch ex As Exception
            success = False
            Return success
        End Try
        Return success
    End Function


    ''' <summary>
    ''' Returns an empty list when no device is found, otherwise the single name "USB.0".
    ''' </summary>
    Public Function Enumerate() As List(Of String) Implements Connection.Enumerate
        ' The search runs even if the lock wait times out. The lock is released only when it was
        ' acquired.
        Dim locked As Boolean = threadlock.Wait(threadtimeout)

        Dim names As New List(Of String)
        Dim counter As Integer = 0
        If CheckIfPresentAndGetUSBDevicePath() Then
            names.Add("USB." & counter)
            counter = counter + 1
        End If
        If locked Then threadlock.Release()
        Return names
    End Function

    ''' <summary>
    ''' deviceName is not consulted: Open always searches again and opens whichever matching device
    ''' comes first. It returns S_FULL when both handles opened and S_ERROR otherwise, including
    ''' when the lock could not be taken.
    ''' </summary>
    Public Function Open(deviceName As String) As Sydelin.ReturnCodes Implements Connection.Open
        Dim writeError As UInt32
        Dim readError As UInt32

        If threadlock.Wait(threadtimeout) = False Then Return ReturnCodes.S_ERROR

        If CheckIfPresentAndGetUSBDevicePath() Then
            ' Handles from an earlier successful Open are closed before they are replaced.
            If AttachedState Then
                WriteHandleToUSBDevice.Close()
                ReadHandleToUSBDevice.Close()
            End If
            ' The share-mode argument receives OPEN_EXISTING, whose value 3 equals FILE_SHARE_READ
            ' Or FILE_SHARE_WRITE. This lets both handles be open on the device at the same time.
            Me.WriteHandleToUSBDevice = NativeMethods.CreateFile(Me.DevicePath, _
                                                                            GENERIC_WRITE, _
                                                                            OPEN_EXISTING, _
                                                                            IntPtr.Zero, _
                                                                            OPEN_EXISTING, _
                                                                            FILE_FLAG_OVERLAPPED, _
                                                                            IntPtr.Zero)
            ' Each error is captured right after its own CreateFile, because the next native call
            ' overwrites the last-error value.
            writeError = CType(Marshal.GetLastWin32Error(), UInteger)

            Me.ReadHandleToUSBDevice = NativeMethods.CreateFile(Me.DevicePath, _
                                                                            GENERIC_READ, _
                                                                            OPEN_EXISTING, _
                                                                            IntPtr.Zero, _
                                                                            OPEN_EXISTING, _
                                                                            FILE_FLAG_OVERLAPPED, _
                                                                            IntPtr.Zero)
            readError = CType(Marshal.GetLastWin32Error(), UInteger)

            ' Both opens must report error 0. For example, a successful write open with a failed
            ' read open sets AttachedButBroken, closes the write handle, and Open returns S_ERROR.
            If (writeError = 0 And readError = 0) Then
                AttachedState = True
                AttachedButBroken = False
            Else
                AttachedState = False
                AttachedButBroken = True
                ' Only a handle whose open succeeded is closed here.
                If writeError = 0 Then WriteHandleToUSBDevice.Close()
                If readError = 0 Then ReadHandleToUSBDevice.Close()
            End If
        Else
            ' The device is no longer found, so any handles from an earlier Open are closed and
            ' both flags cleared.
            If AttachedState Then
                AttachedState = False
                WriteHandleToUSBDevice.Close()
                ReadHandleToUSBDevice.Close()
            End If

            AttachedState = False
            AttachedButBroken = False

        End If
        threadlock.Release()

        ' Attached is evaluated after the lock is released, so it reflects the flags just written
        ' unless another thread changed them in between.
        If Attached() Then
            Return ReturnCodes.S_FULL
        End If

        Return ReturnCodes.S_ERROR
    End Function

    ''' <summary>
    ''' Each handle close sits in its own Try, so a handle that is Nothing or already closed does
    ''' not stop the other close or the flag reset. Close returns False only when the lock cannot be
    ''' taken.
    ''' </summary>
    Public Function Close() As Boolean Implements Connection.Close
        If threadlock.Wait(threadtimeout) = False Then Return False
        Try
            ReadHandleToUSBDevice.Close()
        Catch
        End Try

        Try
            WriteHandleToUSBDevice.Close()
        Catch
        End Try

        AttachedState = False
        AttachedButBroken = False
        threadlock.Release()

        Return True
    End Function

    Public Function Attached() As Boolean Implements Connection.Attached
        Return (AttachedState And Not AttachedButBroken)
    End Function

    ''' <summary>
    ''' Frames str as one command packet in OutBuffer and issues an overlapped WriteFile. It returns
    ''' True on immediate completion or when the completion event fires within the timeout. For
    ''' "*IDN?": length 5, checksum 42+73+68+78+63 = 324 = 0x0144, so bytes 5 and 6 are 0x44 and
    ''' 0x01, and byte 12 is the 0 terminator.
    ''' </summary>
    Private Function Write(ByRef str As String) As Boolean
        Dim writebuf As Byte() = New Byte(MAX_PKT_LENGTH - 1) {}
        Dim count As UInteger = 0
        Dim lasterror As UInteger = 0
        Dim i As Integer, timeout As Integer = 1000

        cmd.command_text = textEncoding.GetBytes(str)

        cmd.command_checksum = 0
        ' Text longer than 58 characters is rejected before any packet byte is written. At exactly
        ' 58, bytes 7 to 64 fill the packet and the terminator below is skipped. The checksum
        ' cannot overflow, since 58 × 255 = 14790 fits in UInt16.
        If str.Length > MAX_MSG_LENGTH Then
            Return False
        End If

        For i = 0 To str.Length - 1
            cmd.command_checksum += cmd.command_text(i)
            writebuf(7 + i) = cmd.command_text(i)
        Next
        If 7 + str.Length < MAX_PKT_LENGTH Then writebuf(7 + str.Length) = 0
        cmd.command_length = CType(str.Length, Byte)

        ' The sequence number advances before the send, even if the send then fails. Read compares
        ' replies against this new value.
        If (sequence_num = 65535) Then
            sequence_num = 0
        Else
            sequence_num += 1
        End If
        cmd.sequence_number = sequence_num

        writebuf(0) = 0
        writebuf(1) = CMD_PROTOCOL_STDCMD
        writebuf(2) = CType(cmd.sequence_number And &HFF, Byte)
        writebuf(3) = CType(cmd.sequence_number >> 8, Byte)

        writebuf(4) = cmd.command_length
        writebuf(5) = CType(cmd.command_checksum And &HFF, Byte)
        writebuf(6) = CType(cmd.command_checksum >> 8, Byte)

        Try
            ' The exception is caught at the bottom of the method, so an unattached connection
            ' just makes Write return False.
            If Not AttachedState Then
                Throw New Exception("Error: Not Connected")
            End If
            ' The packet is copied into the pinned OutBuffer because an overlapped write may keep
            ' reading its buffer after WriteFile returns.
            writebuf.CopyTo(OutBuffer, 0)
            If (NativeMethods.WriteFile(WriteHandleToUSBDevice, OutBuffer, MAX_PKT_LENGTH, count, noverlapped(0))) Then
                Return True
            Else
                ' The write is issued once. Each pass re-reads the last error: a pending write
                ' waits on iocomplete, an interrupted wait or any other error takes 250 ms off
                ' timeout. Starting from 1000, at most four passes run (1000, 750, 500, 250)
                ' before the loop returns False.
                Do
                    lasterror = CType(Marshal.GetLastWin32Error(), UInteger)
                    If (lasterror = ERROR_DEVICE_NOT_CONNECTED) Then
                        'According to the internet this error can result when trying to send data to a device that has suspended.
                        Return False
                    ElseIf (lasterror = ERROR_INVALID_USER_BUFFER) Then
                        ' This error is a result of too many buffers being queued (default max 3)
                        Return False
                    ElseIf (lasterror = ERROR_IO_PENDING) Then
                        ' This error is to be expected because an overlapped IO is being used and then the buffers
                        ' will complete sometime in the future

                        ' The data has been queued for send but hence been sent yet; wait for it to be sent

                        Try
                            ' A signal within timeout means the pending write completed, and the
                            ' AutoResetEvent is cleared again for the next operation.
                            If (Me.iocomplete.WaitOne(timeout)) Then
                                Return True
                            Else
                                Return False
                            End If
                        Catch ex As ThreadInterruptedException
                            timeout -= 250
                            Continue Do
                        End Try
                    Else
                        'Error other than IO_PENDING, DEVICE_NOT_CONNECTED or INVALID_USER_BUFFER
                        ' Don't expect this to happen but retry infase progress can be made
                        timeout -= 250
                    End If

                Loop While timeout > 0

                'Timed out trying to send the data
                Return False

            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Discards packets already queued on the read handle by issuing reads into pINBuffer for as
    ''' long as they complete at once. It then cancels the read left pending. Query calls this
    ''' before each Write so an old reply is not read as the new answer.
    ''' </summary>
    Private Sub Flush()
        Dim count As UInteger
        Dim status As Boolean
        ' InternalHigh carries the transferred byte count, so it is zeroed before the reads.
        noverlapped(0).InternalHigh = IntPtr.Zero
        Do

            status = NativeMethods.ReadFile(ReadHandleToUSBDevice, pINBuffer, MAX_PKT_LENGTH, count, noverlapped(0))

        Loop While status
        NativeMethods.CancelIo(Me.ReadHandleToUSBDevice)
    End Sub

    ''' <summary>
    ''' Reads one packet into pINBuffer, waiting up to 1000 ms, and copies it to InBuffer. It sets
    ''' str to the reply text, then returns True only when the packet is 65 bytes, the protocol byte
    ''' is 2, the length is at most 58, the byte sum matches, and the sequence number equals the one
    ''' last sent.
    ''' </summary>
    Private Function Read(ByRef str As String) As Boolean
        Dim count As UInteger

        Try
            ' Zeroing InternalHigh means a read that never completes cannot leave an old byte
            ' count behind.
            noverlapped(0).InternalHigh = IntPtr.Zero

            If (NativeMethods.ReadFile(ReadHandleToUSBDevice, pINBuffer, MAX_PKT_LENGTH, count, noverlapped(0))) Then
                ' We were lucky a packet was received before we tried to read it
            Else
                ' status was false because a packet has not been received yet, nothing has gone wrong

                If Marshal.GetLastWin32Error = ERROR_IO_PENDING Then
                    'try getting the wait handle

                    If (Me.iocomplete.WaitOne(1000)) Then
                        ' Lucky again a packet has been received and we can now get it
                        count = CType(noverlapped(0).InternalHigh, UInteger)

                    Else
                        ' Still no packet after an attempt at waiting, so the device could be disconnected
                        ' Shutdown reads and writes and try reconnecting
                        NativeMethods.CancelIo(Me.ReadHandleToUSBDevice)
                        ' The pending read is cancelled so it cannot later complete into pINBuffer
                        ' and signal iocomplete during the next operation.
                        Return False
                    End If
                Else
                    ' A more serious error has occurred, so lets shutdown reads and writes and try reconnecting
                    NativeMethods.CancelIo(Me.ReadHandleToUSBDevice)
                    Return False
                End If
            End If

            ' At this point we know we've got a packet, so now we need to work out if the packet is
            ' INbound to the driver from the thPDevice or an ECHO packet as a result of a write
            ' Therefore we can assume that once we continue the read request below, a packet will be waiting
            ' in the queue anyway

            Marshal.Copy(pINBuffer, InBuffer, 0, count)
            ' Any transfer other than a full 65-byte packet is rejected.
            If (Not (MAX_PKT_LENGTH = count)) Then
                Return False
            Else
                resp.protocol_version = InBuffer(1)
                ' The two bytes are joined low byte first; for example, bytes 0x01 and 0x00 give
                ' sequence number 1.
                resp.sequence_number = CType(InBuffer(2), UInt16) Or (CType(InBuffer(3), UInt16) << 8)
                resp.response_length = InBuffer(4)
                resp.response_checksum = CType(InBuffer(5), UInt16) Or (CType(InBuffer(6), UInt16) << 8)

                Dim checksum As Integer = 0

                ' This sum runs before the length check. A response_length above 58 indexes past
                ' InBuffer's 65 bytes, and the exception is caught below, making Read return
                ' False.
                For i As Integer = 0 To resp.response_length - 1
                    checksum += InBuffer(7 + i)
                Next i

                ' str is set before validation, so the caller's variable may hold text even when
                ' Read returns False.
                str = textEncoding.GetString(InBuffer, 7, resp.response_length)
                If (resp.protocol_version <> CMD_PROTOCOL_STDRESP) Then
                    Return False
                End If
                If (resp.response_length > MAX_MSG_LENGTH) Then
                    Return False
                End If
                If (checksum <> resp.response_checksum) Then
                    Return False
                End If
                If (resp.sequence_number <> sequence_num) Then
                    Return False
                End If
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Tries up to four rounds of Flush, Write and Read, sleeping 20 ms between rounds. Each round
    ''' resends the command with a new sequence number. A failed Write ends the call at once.
    ''' Failures are reported as strings beginning with "Error", which SerialPoll depends on.
    ''' </summary>
    Public Function Query(str As String) As String Implements Connection.Query
        If threadlock.Wait(threadtimeout) = False Then Return "Error: timeout waiting for lock"
        If Not Attached() Then
            threadlock.Release()
            Return "Error: not connected"
        End If

        Dim count As Integer = 0

        Dim received As String = ""
        Dim ok As Boolean

        Do
            Flush()
            ok = Write(str)
            If Not ok Then
                threadlock.Release()
                Return "Error: sending"
            End If
            ok = Read(received)
            If (ok = True) Then
                threadlock.Release()
                Return received
            End If
            count += 1
            Try
                ' An interrupt during the pause is swallowed, and the retry count still advances.
                Thread.Sleep(20)
            Catch ex As ThreadInterruptedException

            End Try

        Loop Until count >= 4

        threadlock.Release()
        Return "Error: waiting for receive"

    End Function

    ''' <summary>
    ''' Sends the command without reading any reply. An empty string means the packet was sent;
    ''' failures return "Error" strings.
    ''' </summary>
    Public Function Command(str As String) As String Implements Connection.Command
        If threadlock.Wait(threadtimeout) = False Then Return "Error: timeout waiting for lock"
        If Not Attached() Then
            threadlock.Release()
            Return "Error: not connected"
        End If

        If (Write(str)) Then
            threadlock.Release()
            Return ""
        Else
            threadlock.Release()
            Return "Error: sending"
        End If

    End Function

    ''' <summary>
    ''' Queries "*STB?" and reports whether bit 4 (value 16) of the parsed integer is set. For
    ''' example, "16" gives True and "32" gives False. Any error string fails to parse and gives
    ''' False.
    ''' </summary>
    Public ReadOnly Property MessageAvailable As Boolean Implements Connection.MessageAvailable
        Get
            Dim stb As String = Query("*STB?")
            Dim value As Integer

            Try
                value = Integer.Parse(stb)
            Catch ex As Exception
                Return False
            End Try

            ' The And result is an Integer, and VB treats any nonzero value as True here.
            If (value And 16) Then
                Return True
            End If

            Return False

        End Get
    End Property

    ''' <summary>
    ''' Returns at once: no pending-operation wait is performed for this connection type.
    ''' </summary>
    Public Function Wait() As Boolean Implements Connection.Wait
        Return True
    End Function

    ''' <summary>
    ''' Always reports success with an empty message.
    ''' </summary>
    Public Function Check(ByRef error_message As String) As Boolean Implements Connection.Check
        error_message = ""
        Return True
    End Function

    Public Sub SerialPollEnable(enabled As Boolean) Implements Connection.SerialPollEnable

    End Sub

    ''' <summary>
    ''' Builds a fixed-width text view of the status byte from "*STB?". For value 80 (64 + 16) the
    ''' result is "STB: -- -- -- -- MAV --- RQS -- :". An "Error" reply is shown as value 0.
    ''' </summary>
    Public Function SerialPoll() As String Implements Connection.SerialPoll
        Dim stb As String
        Dim value As Integer
        Dim spoll As String = "STB: "
        stb = Query("*STB?")
        If Not stb.StartsWith("Error") Then
            ' A reply that does not start with "Error" but is not an integer makes Integer.Parse
            ' throw out of this method.
            value = Integer.Parse(stb)
        Else
            value = 0
        End If

        'return bits as B0 = bit0 set, b0 = bit 0 not set, ...

        If (value And 1) Then spoll += "B0 " Else spoll += "-- "
        If (value And 2) Then spoll += "B1 " Else spoll += "-- "
        If (value And 4) Then spoll += "B2 " Else spoll += "-- "
        If (value And 8) Then spoll += "B3 " Else spoll += "-- "
        If (value And 16) Then spoll += "MAV " Else spoll += "--- "
        If (value And 32) Then spoll += "ESR " Else spoll += "--- "
        If (value And 64) Then spoll += "RQS " Else spoll += "--- "
        If (value And 128) Then spoll += "B7 " Else spoll += "-- "
        spoll += ":"

        Return spoll

    End Function

    ''' <summary>
    ''' DeviceClear, InterfaceClear, Status and Trigger each return this same fixed string without
    ''' touching the device.
    ''' </summary>
    Public Function DeviceClear() As String Implements Connection.DeviceClear
        Return "Error: not GPIB"
    End Function

    Public Function InterfaceClear() As String Implements Connection.InterfaceClear
        Return "Error: not GPIB"
    End Function

    Public Function Status() As String Implements Connection.Status
        Return "Error: not GPIB"
    End Function

    Public Function Trigger() As String Implements Connection.Trigger
        Return "Error: not GPIB"
    End Function

#Region "NativeMethods"

    ''' <summary>
    ''' The P/Invoke declarations set SetLastError, so Marshal.GetLastWin32Error returns the error
    ''' of the call just made. The two SetupDiGetDeviceInterfaceDetail overloads differ only in
    ''' RequiredSize: ByRef for the size query, IntPtr for the call that passes IntPtr.Zero.
    ''' </summary>
    Private Class NativeMethods
        ' SetupDiGetClassDevs function
        <DllImport("setupapi.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function SetupDiGetClassDevs(ByRef ClassGuid As Guid, _
                                                   ByVal Enumerator As IntPtr, _
                                                   ByVal hwndParent As IntPtr, _
                                                   ByVal Flags As UInteger _
                                                   ) As IntPtr 'size is the same as a handle
        End Function

        ' SetupDiEnumDeviceInterfaces function
        <DllImport("setupapi.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function SetupDiEnumDeviceInterfaces(ByVal DeviceInfoSet As IntPtr, _
                                                           ByVal DeviceInfoData As IntPtr, _
                                                           ByRef InterfaceClassGuid As Guid, _
                                                           ByVal MemberIndex As UInteger, _
                                                           ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA _
                                                           ) As Boolean
        End Function

        ' SetupDiDestroyDeviceInfoList function
        <DllImport("setupapi.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function SetupDiDestroyDeviceInfoList(ByVal DeviceInfoSet As IntPtr _
                                                            ) As Boolean
        End Function

        ' SetupDiEnumDeviceInfo
        <DllImport("setupapi.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function SetupDiEnumDeviceInfo(ByVal DeviceInfoSet As IntPtr, _
                                                   ByVal MemberIndex As UInteger, _
                                                   ByRef DeviceInterfaceData As SP_DEVINFO_DATA _
                                                   ) As Boolean
        End Function

        ' SetupDiGetDeviceRegistryProperty (for PnP ID)
        <DllImport("setupapi.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function SetupDiGetDeviceRegistryProperty(ByVal DeviceInfoSet As IntPtr, _
                                                                ByRef DeviceInfoData As SP_DEVINFO_DATA, _
                                                                ByVal dwProperty As UInteger, _
                                                                ByRef PropertyRegDataType As UInteger, _
                                                                ByVal PropertyBuffer As IntPtr, _
                                                                ByVal PropertyBufferSize As UInteger, _
                                                                ByRef RequiredSize As UInteger _
                                                                ) As Boolean
        End Function

        ' SetupDiGetDeviceInterfaceDetail
        'second variant to handle null data.
        <DllImport("setupapi.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function SetupDiGetDeviceInterfaceDetail(ByVal DeviceInfoSet As IntPtr, _
                                                               ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, _
                                                               ByVal DeviceInterfaceDetailData As IntPtr, _
                                                               ByVal DeviceInterfaceDetailDataSize As UInteger, _
                                                               ByRef RequiredSize As UInteger, _
                                                               ByVal DeviceInfoData As IntPtr _
                                                               ) As Boolean
        End Function

        'third variant to handle null data.
        <DllImport("setupapi.dll", EntryPoint:="SetupDiGetDeviceInterfaceDetail", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function SetupDiGetDeviceInterfaceDetail(ByVal DeviceInfoSet As IntPtr, _
                                                               ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, _
                                                               ByVal DeviceInterfaceDetailData As IntPtr, _
                                                               ByVal DeviceInterfaceDetailDataSize As UInteger, _
                                                               ByVal RequiredSize As IntPtr, _
                                                               ByVal DeviceInfoData As IntPtr _
                                                               ) As Boolean
        End Function

        <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function RegisterDeviceNotification(ByVal hRecipient As IntPtr, ByVal NotificationFilter As IntPtr, ByVal Flags As UInteger) As IntPtr
        End Function

        ' Open Read and Write to the USB Device
        <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function CreateFile(ByVal FileName As String, ByVal dwDesiredAccess As UInteger, ByVal dwShareMode As UInteger, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As UInteger, ByVal dwFlagsAndAttributes As UInteger, ByVal hTemplateFile As IntPtr) As Microsoft.Win32.SafeHandles.SafeFileHandle
        End Function

        ''' <summary>
        ''' The managed Byte() is pinned only for the duration of the call, which is why the class
        ''' pins OutBuffer for its whole lifetime.
        ''' </summary>
        <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function WriteFile(ByVal hFile As Microsoft.Win32.SafeHandles.SafeFileHandle, ByVal Buffer As Byte(), ByVal nNumberOfBytesToWrite As UInteger, ByRef lpNumberOfBytesWritten As UInteger, _
                                     ByRef lpOverlapped As NativeOverlapped) As Boolean
        End Function

        ''' <summary>
        ''' The buffer is a raw IntPtr, so an overlapped read can keep filling the unmanaged
        ''' pINBuffer after the call returns.
        ''' </summary>
        <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Public Shared Function ReadFile(ByVal hFile As Microsoft.Win32.SafeHandles.SafeFileHandle, ByVal lpBuffer As IntPtr, ByVal nNumberOfBytesToWrite As UInteger, ByRef lpNumberOfBytesRead As UInteger, ByRef lpOverlapped As NativeOverlapped) As Boolean
        End Function
        Private Const FILE_BEGIN As UInteger = 0
        Private Const FILE_CURRENT As UInteger = 1
        Private Const FILE_END As UInteger = 2

        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
        Public Shared Function SetFilePointer(ByVal hFile As Microsoft.Win32.SafeHandles.SafeFileHandle, ByVal lDistanceToMove As UInteger, _
                                             ByVal lpDistanceToMoveHigh As IntPtr, ByVal dwMoveMethod As UInteger) As UInteger
        End Function

        ''' <summary>
        ''' CancelIo cancels I/O on the handle that was issued by the calling thread. Flush and Read
        ''' call it on the same thread that started the read.
        ''' </summary>
        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
        Public Shared Function CancelIo(ByVal hFile As Microsoft.Win32.SafeHandles.SafeFileHandle) As UInteger
        End Function

    End Class
    ''' <summary>
    ''' This is the device-interface header layout used with device-change notifications. Its
    ''' dbcc_name array carries no fixed size.
    ''' </summary>
    Private Structure DEV_BROADCAST_DEVICEINTERFACE
        Public dbcc_size As UInteger
        Public dbcc_devicetype As UInteger
        Public dbcc_reserved As UInteger
        Public dbcc_classguid As Guid
        <MarshalAs(UnmanagedType.ByValArray)> _
        Public dbcc_name() As Char
    End Structure

#End Region

End Class
End Namespace
