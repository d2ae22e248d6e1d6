Imports Microsoft.Win32
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests run one at a time, as set above, because each App changes the current folder and the
''' shared settings.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LoadPreparesTheLaptop()
        Using app As New App()
            Assert.Equal("", app.Read(Function() app.Main.ToolStripStatusLabel1.Text))
            ' The placeholder |UsernameInput| is still in the file after load, before any logon
            ' fills it.
            Assert.Contains("|UsernameInput|", app.Text("C:\ProgramData\Connect\EAPHostUserCredentials.xml"))
            Assert.Contains("<name>iDET</name>", app.Text("C:\ProgramData\Connect\iDET.xml"))
            Assert.Contains("P2150FollowU", app.Text("C:\ProgramData\Connect\Printer.ps1"))
            ' The two profile deletions, the interface query and the disconnect must appear in
            ' this order, one line after another.
            Assert.Contains("cmd /c netsh wlan delete profile DOE-BYO" & vbLf & "cmd /c netsh wlan delete profile EQGUEST" & vbLf &
                            "netsh wlan show interfaces" & vbLf & "cmd /c netsh wlan disconnect", app.Log())
        End Using
    End Sub

    <Fact>
    Public Sub LoadUninstallsAVpn()
        Dim uninstall = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\BYOXTestVPN"
        ' Writes a real uninstall entry to the machine registry, removed again in Finally.
        Using key = Registry.LocalMachine.CreateSubKey(uninstall)
            key.SetValue("DisplayName", "Example VPN Client")
            key.SetValue("UninstallString", "MsiExec.exe /X{0BB1D3A9-6D2C-4F2A-9E7B-1C2D3E4F5A6B}")
        End Using
        Try
            Using app As New App()
                ' Load runs the entry's UninstallString through cmd.exe with /quiet added.
                Assert.Contains("cmd.exe /C MsiExec.exe /X{0BB1D3A9-6D2C-4F2A-9E7B-1C2D3E4F5A6B} /quiet", app.Log())
            End Using
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(uninstall)
        End Try
    End Sub
End Class
