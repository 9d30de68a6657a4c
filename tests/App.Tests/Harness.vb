Imports System.Collections.Generic
Imports System.Reflection
Imports System.Threading

''' <summary>
''' A Connection that answers from a table and records what was sent, so a rule can be driven
''' with replies of the test's choosing.
''' </summary>
Friend Class FakeConnection
    Implements Sydelin.Connection

    ''' <summary>
    ''' Exact command strings map to replies. Any other string gets the unrecognised-command error,
    ''' which lets tests drive that branch.
    ''' </summary>
    Public Replies As New Dictionary(Of String, String)
    ''' <summary>
    ''' Every query and command, in the order sent; tests clear it to count later sends.
    ''' </summary>
    Public Sent As New List(Of String)

    Public Function Query(str As String) As String Implements Sydelin.Connection.Query
        Sent.Add(str)
        Return If(Replies.ContainsKey(str), Replies(str), "Error: UNRECOGNISED COMMAND")
    End Function
    ''' <summary>
    ''' Commands share the query table and log, so a test answers and checks both the same way.
    ''' </summary>
    Public Function Command(str As String) As String Implements Sydelin.Connection.Command
        Return Query(str)
    End Function
    ''' <summary>
    ''' This and the members below return fixed success values, so code that opens, checks or polls
    ''' the connection proceeds without a device.
    ''' </summary>
    Public Function Enumerate() As List(Of String) Implements Sydelin.Connection.Enumerate
        Return New List(Of String)
    End Function
    Public Function Open(device As String) As Sydelin.ReturnCodes Implements Sydelin.Connection.Open
        Return Sydelin.ReturnCodes.S_FULL
    End Function
    Public Function Close() As Boolean Implements Sydelin.Connection.Close
        Return True
    End Function
    Public Function Attached() As Boolean Implements Sydelin.Connection.Attached
        Return True
    End Function
    Public ReadOnly Property MessageAvailable As Boolean Implements Sydelin.Connection.MessageAvailable
        Get
            Return False
        End Get
    End Property
    Public Function Check(ByRef error_message As String) As Boolean Implements Sydelin.Connection.Check
        Return True
    End Function
    Public Function Wait() As Boolean Implements Sydelin.Connection.Wait
        Return True
    End Function
    Public Sub SerialPollEnable(enabled As Boolean) Implements Sydelin.Connection.SerialPollEnable
    End Sub
    Public Function SerialPoll() As String Implements Sydelin.Connection.SerialPoll
        Return "0"
    End Function
    Public Function DeviceClear() As String Implements Sydelin.Connection.DeviceClear
        Return ""
    End Function
    Public Function InterfaceClear() As String Implements Sydelin.Connection.InterfaceClear
        Return ""
    End Function
    Public Function Status() As String Implements Sydelin.Connection.Status
        Return ""
    End Function
    Public Function Trigger() As String Implements Sydelin.Connection.Trigger
        Return ""
    End Function
End Class

''' <summary>Reaches Form1's private parts and runs forms on threads of their own.</summary>
Friend Module Harness
    ''' <summary>
    ''' Public and non-public, instance and static flags together let one lookup reach private
    ''' fields and Shared methods alike.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>
    ''' Takes an instance or a Type; for a Type the field is read as Shared, with target Nothing.
    ''' The loop climbs base types because a private field declared on a base class is not found
    ''' from a derived type. A name found nowhere leaves t Nothing, and the next lookup throws.
    ''' </summary>
    Function GetField(target As Object, name As String) As Object
        Dim t As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Do Until t.GetField(name, Flags) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetField(name, Flags).GetValue(If(TypeOf target Is Type, Nothing, target))
    End Function

    ''' <summary>
    ''' Uses the same base-type walk as GetField, but for instances only.
    ''' </summary>
    Sub SetField(target As Object, name As String, value As Object)
        Dim t As Type = target.GetType()
        Do Until t.GetField(name, Flags) IsNot Nothing
            t = t.BaseType
        Loop
        t.GetField(name, Flags).SetValue(target, value)
    End Sub

    ''' <summary>
    ''' Always looks the method up on Form1, whatever target is; a Nothing target invokes a Shared
    ''' method. An overloaded name makes GetMethod throw AmbiguousMatchException.
    ''' </summary>
    Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Return GetType(Form1).GetMethod(name, Flags).Invoke(target, args)
    End Function

    ''' <summary>An Amplifier whose connection is the given fake.</summary>
    Function FakeAmp(conn As FakeConnection) As Sydelin.Amplifier
        ' The amplifier is never opened; replacing its conn field sends every call to the fake.
        Dim amp As New Sydelin.Amplifier()
        SetField(amp, "conn", conn)
        Return amp
    End Function

    ''' <summary>A Form1 (not loaded) whose amp talks to the fake.</summary>
    Function FormWithFake(conn As FakeConnection) As Form1
        Dim f As New Form1()
        ' The form is built but not shown, so its Load handler has not run when the fake amp is
        ' put in.
        SetField(f, "amp", FakeAmp(conn))
        Return f
    End Function

    ''' <summary>Pumps messages until cond holds or ms pass; returns cond.</summary>
    Function WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        ' DoEvents lets queued UI work, such as invokes from a worker thread, run while the test
        ' waits. cond is checked once more after the loop, so a success right at the deadline
        ' still counts.
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do Until cond() OrElse sw.ElapsedMilliseconds > ms
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return cond()
    End Function

    ''' <summary>
    ''' Fresh settings (no earlier run counts), then a loaded Form1 on a new STA thread (FormLoad
    ''' names its thread once), the body, and the close.
    ''' </summary>
    Sub WithForm(body As Action(Of Form1), Optional boardId As String = "")
        ' A failure on the form thread is caught and stored here, then rethrown on the test
        ' thread, which is where xUnit looks for failures.
        Dim err As Exception = Nothing
        Dim t As New Thread(
            Sub()
                Try
                    ' These settings are written before Form1 is constructed, so its load reads
                    ' them and not values left by an earlier run.
                    My.MySettings.Default.WindowX = 40
                    My.MySettings.Default.WindowY = 30
                    My.MySettings.Default.UpdateRate = 200
                    My.MySettings.Default.AmpBoardId = boardId
                    Dim f As New Form1()
                    f.Show()
                    ' Processes pending messages from Show so that load work has finished before
                    ' the body runs.
                    Application.DoEvents()
                    Try
                        body(f)
                    Finally
                        ' The body may already have closed the form, as the close test does.
                        If Not f.IsDisposed Then f.Close()
                    End Try
                Catch ex As Exception
                    err = ex
                End Try
            End Sub)
        ' Windows Forms needs a single-threaded apartment. A new thread per form also matters
        ' because a thread's Name can be set only once.
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ' Waits up to two minutes, so a hung form fails the test instead of blocking the run.
        Xunit.Assert.True(t.Join(120000), "form thread hung")
        ' Wrapping keeps the form thread's exception, with its stack trace, as InnerException.
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    ''' <summary>The adaptor list entry whose name starts with prefix.</summary>
    Function Entry(f As Form1, prefix As String) As String
        ' Returns the first match in list order, or Nothing when no item starts with prefix; every
        ' item must be a String for the loop's cast.
        For Each s As String In f.lbxAmpDevice.Items
            If s.StartsWith(prefix) Then Return s
        Next
        Return Nothing
    End Function
End Module
