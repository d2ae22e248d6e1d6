Imports Xunit

''' <summary>
''' Each test starts the program through App with files seeded in its start folder, such as WMI rows
''' and a powershell.exe.sh script that acts out PowerShell. It clicks the logon button and answers
''' the message boxes in order, then checks the messages, the commands recorded in windows.log and
''' the files left behind.
''' </summary>
Public Class AuthenticateTests

    ''' <summary>
    ''' A productState of 397312 lets the logon go on, while 393472 brings the no-antivirus message,
    ''' as the tests below show.
    ''' </summary>
    Private Const Antivirus = "WMI/root/securitycenter2/AntivirusProduct"
    Private Const Printers = "WMI/root/cimv2/Win32_Printer"
    ''' <summary>
    ''' Tests join this with the start folder by Path.Combine, so the file is looked for inside the
    ''' test's own folder.
    ''' </summary>
    Private Const Credentials = "C:\ProgramData\Connect\HostUserCredentials.xml"

    ' Acts out PowerShell: Printer.ps1 installs the printer, and each run keeps a copy of the credentials file.
    Private Const PowerShell = "case ""$*"" in *Printer.ps1*) printf 'Name=P2150FollowU\tDefault=False\n' >> " & Printers & ";; esac" & vbLf &
        "cp 'C:\ProgramData\Connect\HostUserCredentials.xml' credentials.xml"

    ''' <summary>
    ''' Fills both fields on the main window's own thread, since the controls belong to it, and
    ''' returns Button1 for Click to press.
    ''' </summary>
    Private Shared Function Logon(app As App, username As String, password As String) As Button
        Return app.Read(Function()
                            app.Main.UsernameInput.Text = username
                            app.Main.PasswordInput.Text = password
                            Return app.Main.Button1
                        End Function)
    End Function

    <Fact>
    Public Sub AuthenticateJoinsTheSchoolNetwork()
        Using app As New App(Antivirus, "displayName=Windows Defender" & vbTab & "productState=397312",
                             Printers, "Name=Microsoft Print to PDF" & vbTab & "Default=True" & vbLf,
                             "powershell.exe.sh", PowerShell)
            ' Yes accepts the first question, which No declines as
            ' DeclinedAgreementWritesNoCredentials shows; the next box gets No and any later ones
            ' OK.
            app.Click(Logon(app, "alice@school.example", "Secret1"), DialogResult.Yes, DialogResult.No)
            ' A successful run ends by closing the program, so the test waits for its thread to
            ' end before reading files.
            App.WaitFor(Function() app.Closed)
            ' credentials.xml is the copy the PowerShell script makes on each run, so it holds
            ' what the program wrote to the credentials file.
            Dim credentials = app.Text("credentials.xml")
            Assert.Contains("<MsChapV2:Username>alice</MsChapV2:Username>", credentials)
            Assert.Contains("<MsChapV2:Password>Secret1</MsChapV2:Password>", credentials)
            Assert.Contains("<MsChapV2:LogonDomain>SOC</MsChapV2:LogonDomain>", credentials)
            Dim log = app.Log()
            Assert.Contains("cmd /c cmdkey /generic:proxy1.site.example /User:alice /Pass:Secret1", log)
            Assert.Contains("cmd /c cmdkey /generic:proxy2.site.example /User:alice /Pass:Secret1", log)
            Assert.Matches("cmd /c net use O: \S+ Secret1 /USER:SOC\\alice", log)
            Assert.Contains("Printer.ps1 -Username alice -Password Secret1", log)
            ' The fake Printer.ps1 appended P2150FollowU with Default=False, and SetDefaultPrinter
            ' then rewrote the file so it is the only default.
            Assert.Equal("Name=Microsoft Print to PDF" & vbTab & "Default=False" & vbLf & "Name=P2150FollowU" & vbTab & "Default=True" & vbLf, app.Text(Printers))
        End Using
    End Sub

    ' The branches the job rests on: what stops it before it connects, and the staff's drives.

    <Fact>
    Public Sub EmptyDetailsRunNothing()
        Using app As New App()
            Dim loaded = app.Log()
            app.Click(Logon(app, "alice", ""))
            Assert.Equal({"Please enter your network Username & Password!"}, app.Messages)
            ' An empty password stops the job with only this prompt, and the log stays as it was
            ' after load.
            Assert.Equal(loaded, app.Log())
        End Using
    End Sub

    <Fact>
    Public Sub DeclinedAgreementWritesNoCredentials()
        Using app As New App(Antivirus, "displayName=Windows Defender" & vbTab & "productState=397312")
            app.Click(Logon(app, "alice", "Secret1"), DialogResult.No)
            ' Declining turns both fields back on so the user can try again.
            Assert.True(app.Read(Function() app.Main.UsernameInput.Enabled AndAlso app.Main.PasswordInput.Enabled))
            Assert.False(IO.File.Exists(IO.Path.Combine(app.Folder, Credentials)))
        End Using
    End Sub

    <Fact>
    Public Sub NoEnabledAntivirusWritesNoCredentials()
        Using app As New App(Antivirus, "displayName=Windows Defender" & vbTab & "productState=393472")
            app.Click(Logon(app, "alice", "Secret1"), DialogResult.Yes)
            Assert.Equal("No Anti-virus found, You are required to have an Anti-Virus software installed.", app.Messages.Last())
            Assert.False(IO.File.Exists(IO.Path.Combine(app.Folder, Credentials)))
        End Using
    End Sub

    <Fact>
    Public Sub FailedNetworkCheckLeavesNoCredentials()
        Using app As New App(Antivirus, "displayName=Windows Defender" & vbTab & "productState=397312")
            Global.BYOX_Connect.My.MySettings.Default("PingAddress") = "240.0.0.1" ' reserved, never answers
            app.Click(Logon(app, "alice", "Secret1"), DialogResult.Yes)
            App.WaitFor(Function() app.Closed)
            Assert.False(IO.File.Exists(IO.Path.Combine(app.Folder, Credentials)))
        End Using
    End Sub

    <Fact>
    Public Sub StaffGetTheStaffDrives()
        ' The stub reads \\files2.site.example\... as /files2.site.example/..., so this makes that
        ' share path a real folder during the test.
        IO.Directory.CreateDirectory("/files2.site.example/Data/Staff/_ICT_Dbs")
        Try
            Using app As New App(Antivirus, "displayName=Windows Defender" & vbTab & "productState=397312")
                ' Yes to the first question, then No to the next two, one of which asks about
                ' projector software.
                app.Click(Logon(app, "bob", "Secret2"), DialogResult.Yes, DialogResult.No, DialogResult.No)
                Assert.Contains("Please install Projector Software?", app.Messages)
                Dim log = app.Log()
                Assert.Matches("cmd /c net use S: \S+ Secret2 /USER:SOC\\bob", log)
                Assert.Matches("cmd /c net use Q: \S+ Secret2 /USER:SOC\\bob", log)
                Assert.Contains("Create_Staff_Shortcuts.ps1", log)
            End Using
        Finally
            ' Removed in Finally so a failed assertion cannot leave the folder behind for later
            ' tests.
            IO.Directory.Delete("/files2.site.example", True)
        End Try
    End Sub
End Class
