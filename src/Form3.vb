''' <summary>
''' Lets the user remove this app's network settings and files from the machine, email support, or
''' go back to Form1, working on Form1 through its default instance. Form3_Load minimizes Form1, and
''' Button3 restores it and enables its Authenticate button again. Cleanup in Button1_Click runs in
''' a fixed order: stored proxy credentials, then wireless profiles, then files under the user's
''' profile. Each command runs in a hidden cmd process and is awaited before the next starts, and
''' Label1 shows which stage is running.
''' </summary>
Public Class Form3
    ''' <summary>
    ''' Late-bound COM object created with each Form3 instance, so building the form needs Windows
    ''' Script Host to be present.
    ''' </summary>
    Dim objWSHShell = CreateObject("WScript.Shell")
    ''' <summary>
    ''' Expands %USERNAME% through the shell object. This gives the bare account name, while
    ''' Button1_Click takes its own name from My.User.Name.
    ''' </summary>
    Dim Username = objWSHShell.expandEnvironmentStrings("%USERNAME%")
    ''' <summary>
    ''' Form1 is its default instance. Closing this form restores it from the minimized state set in
    ''' Form3_Load, clears its status text and enables Authenticate again.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Closing does not end this handler, so the Form1 lines below still run after Close.
        Me.Close()
        Form1.WindowState = FormWindowState.Normal
        Form1.ToolStripStatusLabel1.Text = ""
        Form1.Button1.Enabled = True

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' The mailto URI hands the message to the default mail client. Spaces in the subject must
        ' stay encoded as %20. Mono hands no URI on by itself: there xdg-open finds the mail client.
        Dim mailto = "mailto:itsupport@school.example?subject=BYOx%20App%20Support"
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", mailto)
        Else
            System.Diagnostics.Process.Start(mailto)
        End If
    End Sub
    ''' <summary>
    ''' Runs the whole cleanup on the UI thread, so the form stays unresponsive until the last file
    ''' check ends. No command's exit code is read, so a failed or absent item never stops the later
    ''' steps.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim PI As New ProcessStartInfo
        Dim Username1() As String
        ' Hard-coded path, so this handler only works on Windows installed on drive C.
        PI.FileName = "C:\WINDOWS\system32\cmd"
        Username1 = My.User.Name.Split("\")

        Label1.Text = "Removing Network Settings"
        ' The UI thread is busy until the handler returns, so Refresh forces the new label text to
        ' paint now.
        Me.Refresh()
        ' cmdkey /delete removes the stored Windows credential saved for this proxy host.
        PI.Arguments = "/c cmdkey /delete:proxy1.school.example"
        PI.WindowStyle = ProcessWindowStyle.Hidden
        ' WaitForExit keeps the commands strictly sequential, so the status text matches the step
        ' actually running.
        Process.Start(PI).WaitForExit()
        PI.Arguments = "/c cmdkey /delete:proxy2.school.example"
        PI.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(PI).WaitForExit()
        ' Deletes the named wireless profile for every interface. When the profile does not exist,
        ' netsh just reports it and the next step still runs.
        PI.Arguments = "/c netsh wlan delete profile TALSAREL-X"
        PI.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(PI).WaitForExit()
        Me.Refresh()
        PI.Arguments = "/c netsh wlan delete profile iDET"
        PI.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(PI).WaitForExit()
        Me.Refresh()
        ' The doubled quotes pass "iDET 2" in quotes, so netsh reads the space as part of the
        ' profile name.
        PI.Arguments = "/c netsh wlan delete profile ""iDET 2"""
        PI.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(PI).WaitForExit()
        Me.Refresh()
        PI.Arguments = "/c netsh wlan delete profile DOE-BYO"
        PI.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(PI).WaitForExit()
        Me.Refresh()
        PI.Arguments = "/c netsh wlan delete profile VELSAFEN"
        PI.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(PI).WaitForExit()
        Me.Refresh()

        ' The file stage starts only after all network commands have exited.
        Label1.Text = "Removing Files"
        Me.Refresh()


        ' FileExists only skips files that are absent. A locked or protected file that DeleteFile
        ' cannot remove stays, and the later files and shortcuts are still removed.
        On Error Resume Next
        ' Every path is built as C:\Users\<name>, so files are found only when the profile folder
        ' has the same name as the account.
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "BYOX_Connect.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "BYOX_Connect.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "ConsoleApplication1.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "ConsoleApplication1.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "DOE-BYO.xml")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "DOE-BYO.xml")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "iDET.xml")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "iDET.xml")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "ManagedWifi.dll")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "ManagedWifi.dll")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "ManagedWifi.pdb")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "ManagedWifi.pdb")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "TALSAREL-X.xml")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "TALSAREL-X.xml")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "EAPHostUserCredentials.xml")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "EAPHostUserCredentials.xml")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "HostUserCredentials.xml")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "HostUserCredentials.xml")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "Run.vbs")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "Run.vbs")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "Startup.vbs")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "Startup.vbs")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "Av.txt")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\AppData\Local\Connect\" + "Av.txt")
        End If
        ' From here the same check-then-delete pattern clears the app's launchers and shortcuts
        ' from the user's Desktop rather than from the Connect folder.
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "BYOX_Connect.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "BYOX_Connect.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "Acer Testing.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "Acer Testing.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "Evrara Installation Menu.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "Evrara Installation Menu.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "ClickView Player.lnk")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "ClickView Player.lnk")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "My-eDiary.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "My-eDiary.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "OneSchool.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "OneSchool.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "School Email.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "School Email.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "Student Notices.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "Student Notices.exe")
        End If
        If (My.Computer.FileSystem.FileExists("C:\Users\" + Username1(1) + "\Desktop\" + "Typing Tournament.exe")) Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" + Username1(1) + "\Desktop\" + "Typing Tournament.exe")
        End If

    End Sub

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Form1 stays minimized while this form is open. Button3 is what restores it.
        Form1.WindowState = FormWindowState.Minimized



        ' Sets this form to normal explicitly, so it shows at full size while Form1 is minimized.
        Me.WindowState = FormWindowState.Normal


    End Sub
End Class
