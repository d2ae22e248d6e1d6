Imports Xunit

Public Class HelpTests

    <Fact>
    Public Sub HelpOpensOnTopAndExitRestoresTheMainWindow()
        Using app As New App()
            ' Button3 on the main window opens the help window, Form3.
            app.Click(app.Main.Button3)
            Dim help = app.Window(Of Form3)()
            Assert.True(app.Read(Function() help.Visible AndAlso help.TopMost))
            ' The main window is polled for Minimized rather than checked at once, as the change
            ' may come a little after the click.
            App.WaitFor(Function() app.Read(Function() app.Main.WindowState) = FormWindowState.Minimized)
            ' Help's Button3 closes Form3; the main window then returns to Normal with an empty
            ' status and Button1 enabled.
            app.Click(help.Button3)
            Assert.Null(app.Window(Of Form3)())
            App.WaitFor(Function() app.Read(Function() app.Main.WindowState) = FormWindowState.Normal)
            Assert.Equal("", app.Read(Function() app.Main.ToolStripStatusLabel1.Text))
            Assert.True(app.Read(Function() app.Main.Button1.Enabled))
        End Using
    End Sub

    ' Acts out netsh: it deletes a profile when the profile's name is the one argument after "profile".
    Private Const Netsh = "[ ""$2 $3 $4 $5"" = ""netsh wlan delete profile"" ] && [ $# = 6 ] && echo ""$6"" >> profiles"

    <Fact>
    Public Sub RemoveDeletesTheAppsFiles()
        Dim user = Environment.UserName
        Dim files = {"C:\Users\" & user & "\AppData\Local\Connect\BYOX_Connect.exe", "C:\Users\" & user & "\AppData\Local\Connect\iDET.xml",
                     "C:\Users\" & user & "\Desktop\OneSchool.exe"}
        ' cmd.sh acts out cmd, and its netsh check appends each deleted wlan profile's name to the
        ' file profiles.
        Using app As New App(files(0), "", files(1), "", files(2), "", "cmd.sh", Netsh)
            app.Click(app.Main.Button3)
            app.Click(app.Window(Of Form3)().Button1)
            Assert.All(files, Sub(file) Assert.False(IO.File.Exists(IO.Path.Combine(app.Folder, file))))
            Assert.Contains("cmd /c cmdkey /delete:proxy1.school.example" & vbLf & "cmd /c cmdkey /delete:proxy2.school.example" & vbLf, app.Log())
            ' The names must end the file in this order, and iDET 2 appears only when passed as
            ' one quoted argument, since the script demands exactly six.
            Assert.EndsWith("TALSAREL-X" & vbLf & "iDET" & vbLf & "iDET 2" & vbLf & "DOE-BYO" & vbLf & "VELSAFEN" & vbLf, app.Text("profiles"))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveGoesOnPastAFileItCannotDelete()
        Dim user = Environment.UserName
        Dim locked = "C:\Users\" & user & "\AppData\Local\Connect\BYOX_Connect.exe", shortcut = "C:\Users\" & user & "\Desktop\OneSchool.exe"
        Using app As New App(locked, "", shortcut, "")
            ' chattr +i makes the file immutable, so its deletion fails the way a locked file's
            ' would.
            Dim attribute = Sub(change As String) Process.Start("chattr", change & " """ & IO.Path.Combine(app.Folder, locked) & """").WaitForExit()
            attribute("+i")
            Try
                app.Click(app.Main.Button3)
                app.Click(app.Window(Of Form3)().Button1)
                ' The undeletable file stays, yet removal carries on and the shortcut is still
                ' deleted.
                Assert.True(IO.File.Exists(IO.Path.Combine(app.Folder, locked)))
                Assert.False(IO.File.Exists(IO.Path.Combine(app.Folder, shortcut)))
            Finally
                attribute("-i")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub EmailSupportHandsTheAddressToTheMailClient()
        Using app As New App("mail-client", "printf '%s' ""$1"" > mailed")
            ' Sets BROWSER to run the script, which writes the link it is handed to the file
            ' mailed.
            Environment.SetEnvironmentVariable("BROWSER", "sh " & IO.Path.Combine(app.Folder, "mail-client"))
            app.Click(app.Main.Button3)
            app.Click(app.Window(Of Form3)().Button2)
            ' The mail client runs as a separate process, so its output file is polled for.
            App.WaitFor(Function() app.Text("mailed") <> "")
            ' The space in the subject must reach the client encoded as %20.
            Assert.Equal("mailto:itsupport@school.example?subject=BYOx%20App%20Support", app.Text("mailed"))
        End Using
    End Sub

    <Fact>
    Public Sub CloseEndsTheProgram()
        Using app As New App()
            ' Button2 on the main window is Close, which ends the program's thread.
            app.Click(app.Main.Button2)
            App.WaitFor(Function() app.Closed)
        End Using
    End Sub
End Class
