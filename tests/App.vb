Imports System.Threading

' Runs BYOX Connect as its start does, in a fresh start folder and on a thread of its own, with its ping
' setting pointed at this machine, and answers its message boxes for the test.
Friend Class App
    Implements IDisposable

    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "byox-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly program As Thread
    Private ReadOnly answered As New HashSet(Of Form)

    ' files: pairs of a path in the start folder and its text.
    Public Sub New(ParamArray files As String())
        IO.Directory.CreateDirectory(Folder)
        For i = 0 To files.Length - 1 Step 2
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.Combine(Folder, files(i))))
            IO.File.WriteAllText(IO.Path.Combine(Folder, files(i)), files(i + 1))
        Next
        Environment.CurrentDirectory = Folder
        Global.BYOX_Connect.My.MySettings.Default("PingAddress") = "127.0.0.1"
        Dim started As New ManualResetEventSlim()
        program = New Thread(Sub()
                                 AddHandler Application.Idle, Sub() started.Set()
                                 Call New Global.BYOX_Connect.My.MyApplication().Run({})
                             End Sub)
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        started.Wait()
    End Sub

    Public Function Window(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    Public ReadOnly Property Main As Form1
        Get
            Return Window(Of Form1)()
        End Get
    End Property

    Public ReadOnly Property Closed As Boolean
        Get
            Return Not program.IsAlive
        End Get
    End Property

    Public Function Text(path As String) As String
        path = IO.Path.Combine(Folder, path)
        Return If(IO.File.Exists(path), IO.File.ReadAllText(path), "")
    End Function

    Public Function Log() As String
        Return Text("windows.log")
    End Function

    ' Runs the code on the main window's own thread and hands back its value.
    Public Function Read(Of T)(value As Func(Of T)) As T
        Return CType(Main.Invoke(value), T)
    End Function

    ' Clicks the button and answers each message box it shows with the next answer (OK when none are left)
    ' until its handler returns.
    Public Sub Click(button As Button, ParamArray answers As DialogResult())
        Dim done As New ManualResetEventSlim()
        Dim queue As New Queue(Of DialogResult)(answers)
        button.BeginInvoke(Sub()
                               button.PerformClick()
                               done.Set()
                           End Sub)
        Dim timeout = DateTime.Now.AddSeconds(120)
        While Not done.Wait(100)
            If DateTime.Now > timeout Then Throw New TimeoutException()
            For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso Not answered.Contains(f)).ToList()
                answered.Add(box)
                Messages.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                Dim answer = If(queue.Count > 0, queue.Dequeue(), DialogResult.OK)
                box.BeginInvoke(Sub() box.DialogResult = answer)
            Next
        End While
    End Sub

    Public Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim timeout = DateTime.Now.AddSeconds(60)
        While Not condition()
            If DateTime.Now > timeout Then Throw New TimeoutException()
            Thread.Sleep(100)
        End While
    End Sub

    ' Closes what the test left open, the help window too.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            form.BeginInvoke(Sub() form.Close())
        Next
        program.Join(10000)
    End Sub
End Class
