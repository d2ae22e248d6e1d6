Imports Xunit

Public Class HelpTests

    <Fact>
    Public Sub HelpOpensOnTopAndExitRestoresTheMainWindow()
        Using app As New App()
            app.Click(app.Main.Button3)
            Dim help = app.Window(Of Form3)()
            Assert.True(app.Read(Function() help.Visible AndAlso help.TopMost))
            App.WaitFor(Function() app.Read(Function() app.Main.WindowState) = FormWindowState.Minimized)
            app.Click(help.Button3)
            Assert.Null(app.Window(Of Form3)())
            App.WaitFor(Function() app.Read(Function() app.Main.WindowState) = FormWindowState.Normal)
            Assert.Equal("", app.Read(Function() app.Main.ToolStripStatusLabel1.Text))
            Assert.True(app.Read(Function() app.Main.Button1.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveDeletesTheAppsFiles()
        Dim user = Environment.UserName
        Dim files = {"C:\Users\" & user & "\AppData\Local\Connect\BYOX_Connect.exe", "C:\Users\" & user & "\AppData\Local\Connect\iDET.xml",
                     "C:\Users\" & user & "\Desktop\OneSchool.exe"}
        Using app As New App(files(0), "", files(1), "", files(2), "")
            app.Click(app.Main.Button3)
            app.Click(app.Window(Of Form3)().Button1)
            Assert.All(files, Sub(file) Assert.False(IO.File.Exists(IO.Path.Combine(app.Folder, file))))
            Assert.Contains("cmd /c cmdkey /delete:proxy1.school.example" & vbLf & "cmd /c cmdkey /delete:proxy2.school.example" & vbLf &
                            "cmd /c netsh wlan delete profile TALSAREL-X", app.Log())
        End Using
    End Sub

    <Fact>
    Public Sub EmailSupportHandsTheAddressToTheMailClient()
        Using app As New App("mail-client", "printf '%s' ""$1"" > mailed")
            Environment.SetEnvironmentVariable("BROWSER", "sh " & IO.Path.Combine(app.Folder, "mail-client"))
            app.Click(app.Main.Button3)
            app.Click(app.Window(Of Form3)().Button2)
            App.WaitFor(Function() app.Text("mailed") <> "")
            Assert.Equal("mailto:itsupport@school.example?subject=BYOx%20App%20Support", app.Text("mailed"))
        End Using
    End Sub

    <Fact>
    Public Sub CloseEndsTheProgram()
        Using app As New App()
            app.Click(app.Main.Button2)
            App.WaitFor(Function() app.Closed)
        End Using
    End Sub
End Class
