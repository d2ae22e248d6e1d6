Imports System.ComponentModel
Imports System.Management
Imports System.Net.Mail
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32
Imports IWshRuntimeLibrary


Public Class Form1


    Private retryCount As Integer = 0

    Private objOS As ManagementObjectSearcher

    Private objCS As ManagementObjectSearcher

    Private objMgmt As ManagementObject

    Private statusUpdate As ToolStripStatusLabel
    Dim versionNumber As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor

    Dim reader As System.IO.StreamReader

    ''' <summary>
    ''' A late-bound shell object created when the form is constructed. The next field expands
    ''' %USERNAME% through it at that same moment, so the value reflects the account running the
    ''' process.
    ''' </summary>
    Private objWSHShell = CreateObject("WScript.Shell")
    Private Username = objWSHShell.expandEnvironmentStrings("%USERNAME%")
    Private bInstalled As Boolean
    ''' <summary>
    ''' DetectAV sets this to the display name of a matching security product, and LogExport writes
    ''' it out. When the Ctrl shortcut in AUPolicy skips DetectAV, it stays unset, and CStr turns it
    ''' into an empty string in the log row.
    ''' </summary>
    Public AntiVirus

    ''' <summary>
    ''' Set to "First" only when Load has to create the working folder; no other code in the class
    ''' changes it.
    ''' </summary>
    Public FirstRun
    ''' <summary>
    ''' Substituted for the |Domain| token in the credential template by WriteXMLFile. The net use
    ''' commands build their own "SOC\" prefix, so changing this field alone leaves the drive
    ''' mappings unchanged.
    ''' </summary>
    Dim Domain = "SOC"
    Dim Sitecode = "2150"
    ''' <summary>
    ''' An empty string means the year level has not been determined yet. The retry loop in
    ''' connectToNetwork stops as soon as SecondGo has put any other value here.
    ''' </summary>
    Dim Year_Level = ""


    ''' <summary>
    ''' Root folder for installer files. Load sets it either to a removable drive root such as "E:\"
    ''' or to a share path. Both end in a backslash, which OfficeInstaller's plain string
    ''' concatenation relies on.
    ''' </summary>
    Dim FileLocation = ""

    ''' <summary>
    ''' Declare without an Ansi or Unicode modifier marshals strings as ANSI, which matches the "A"
    ''' entry points named in the Alias clauses.
    ''' </summary>
    Public Declare Function AddPrinterConnection Lib "winspool.drv" Alias "AddPrinterConnectionA" (ByVal pName As String) As Long
    Public Declare Function DeletePrinterConnection Lib "winspool.drv" Alias "DeletePrinterConnectionA" (ByVal pName As String) As Integer

    ''' <summary>
    ''' Runs on the UI thread before the form is usable. It prepares the hidden working folder,
    ''' extracts the embedded payloads, clears older wireless profiles and leftover files, keeps a
    ''' desktop copy of the executable current, and finally checks for VPN software. Every external
    ''' command here is waited on, so the window stays unresponsive until all of them finish.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim startInfo As New ProcessStartInfo()
        Dim start2Info As New ProcessStartInfo()
        start2Info.FileName = "C:\WINDOWS\system32\cmd"
        Dim userParts As String()
        userParts = My.User.Name.Split("\"c)
        startInfo.FileName = "C:\WINDOWS\system32\cmd"
        VersionLabel.Text = "Version: " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor


        Dim screenBounds As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
        ' Centres the form horizontally in the primary working area and pins it near the top. For
        ' example, a 1920-pixel-wide area and a 400-pixel form give Left = 760.
        Me.Left = (screenBounds.Width - Me.Width) / 2
        Me.Top = 10

        Dim netshProcess As New Process()

        Year_Level = ""

        ' On a first run the folder is created and marked hidden. On later runs the stale profile
        ' XML is removed so that the extraction block below writes a fresh copy.
        If Not My.Computer.FileSystem.DirectoryExists("C:\ProgramData\Connect") Then
            FirstRun = "First"
            System.IO.Directory.CreateDirectory("C:\ProgramData\Connect")

            System.IO.File.SetAttributes("C:\ProgramData\Connect", IO.FileAttributes.Hidden)
        Else
            If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\iDET.xml") Then
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\iDET.xml")
            End If


            ' A short pause before the hidden attribute is reapplied to the existing folder.
            System.Threading.Thread.Sleep(100)
            System.IO.File.SetAttributes("C:\ProgramData\Connect", IO.FileAttributes.Hidden)

        End If

        ' The loop does not stop at the first hit, so when several removable drives carry the
        ' Office install batch file, the last one enumerated wins.
        For Each foundDrive As System.IO.DriveInfo In My.Computer.FileSystem.Drives
            If foundDrive.DriveType = IO.DriveType.Removable Then
                If (My.Computer.FileSystem.FileExists(foundDrive.Name & "files\Install-Office365-ProPlus.bat")) Then
                    FileLocation = foundDrive.Name
                End If

            End If
        Next

        ' With no suitable removable drive, installers are taken from the network share path,
        ' which also ends in a backslash.
        If FileLocation = "" Then
            FileLocation = "\\apps2.site.example\Apps\Install\"
        End If


        ' This executable is extracted only when it is absent, so an existing copy is kept even if
        ' the embedded resource differs.
        If Not My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\ConsoleApplication1.exe") Then
            Call SaveFromResource("C:\ProgramData\Connect\ConsoleApplication1.exe", My.Resources.ConsoleApplication1)
        End If

        ' SaveFromResource appends, so each binary payload is deleted before it is rewritten to
        ' stop the file from growing. If the delete throws, the empty Catch also skips the rewrite
        ' and the old file stays in place.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\ManagedWifi.dll") Then
            Try
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\ManagedWifi.dll")
                System.Threading.Thread.Sleep(100)
                Call SaveFromResource("C:\ProgramData\Connect\ManagedWifi.dll", My.Resources.ManagedWifi)
            Catch
            End Try
        Else
            Call SaveFromResource("C:\ProgramData\Connect\ManagedWifi.dll", My.Resources.ManagedWifi)
        End If

        ' This text resource is the credential template whose |UsernameInput|, |PasswordInput| and
        ' |Domain| tokens WriteXMLFile fills in later.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\EAPHostUserCredentials.xml") Then
            Try
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\EAPHostUserCredentials.xml")
                System.Threading.Thread.Sleep(100)
                System.IO.File.WriteAllText("C:\ProgramData\Connect\EAPHostUserCredentials.xml", My.Resources.EAPHostUserCredentials)
            Catch
            End Try
        Else
            System.IO.File.WriteAllText("C:\ProgramData\Connect\EAPHostUserCredentials.xml", My.Resources.EAPHostUserCredentials)
        End If

        ' This profile file is only removed; no other code in the class recreates it.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\QDETA-X.xml") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\QDETA-X.xml")
        End If

        ' Because the earlier branch may already have deleted this file, the Else path usually
        ' runs and writes the profile XML that WirelessConnect passes to the helper executable.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\iDET.xml") Then
            Try
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\iDET.xml")
                System.Threading.Thread.Sleep(100)
                System.IO.File.WriteAllText("C:\ProgramData\Connect\iDET.xml", My.Resources.iDET)
            Catch
            End Try
        Else
            System.IO.File.WriteAllText("C:\ProgramData\Connect\iDET.xml", My.Resources.iDET)
        End If

        ' The older script is removed. Printer.ps1 and Removal.ps1 are re-extracted below for
        ' SecondPrinterInstallation and RemovePrinterSettings.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\RemovePrinter.ps1") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\RemovePrinter.ps1")
        End If

        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Printer.ps1") Then
            Try
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Printer.ps1")
                System.Threading.Thread.Sleep(100)
                Call SaveFromResource("C:\ProgramData\Connect\Printer.ps1", My.Resources.Printer)
            Catch
            End Try
        Else
            Call SaveFromResource("C:\ProgramData\Connect\Printer.ps1", My.Resources.Printer)
        End If

        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Removal.ps1") Then
            Try
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Removal.ps1")
                System.Threading.Thread.Sleep(100)
                Call SaveFromResource("C:\ProgramData\Connect\Removal.ps1", My.Resources.Removal)
            Catch
            End Try
        Else
            Call SaveFromResource("C:\ProgramData\Connect\Removal.ps1", My.Resources.Removal)
        End If

        ' The .inf is written as text and the matching .cat as binary, each using the same
        ' delete-then-write pattern.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\eSf6u.inf") Then
            Try
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\eSf6u.inf")
                System.Threading.Thread.Sleep(100)
                System.IO.File.WriteAllText("C:\ProgramData\Connect\eSf6u.inf", My.Resources.eSf6u2)
            Catch
            End Try
        Else
            System.IO.File.WriteAllText("C:\ProgramData\Connect\eSf6u.inf", My.Resources.eSf6u2)
        End If

        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\eSf6u.cat") Then
            Try
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\eSf6u.cat")
                System.Threading.Thread.Sleep(100)
                Call SaveFromResource("C:\ProgramData\Connect\eSf6u.cat", My.Resources.esf6u6)
            Catch
            End Try
        Else
            Call SaveFromResource("C:\ProgramData\Connect\eSf6u.cat", My.Resources.esf6u6)
        End If

        ' Each wireless profile deletion runs in a hidden cmd window and is waited on, with a 500
        ' ms gap between deletions. A profile that does not exist only makes netsh print an error
        ' nobody sees.
        startInfo.Arguments = "/c netsh wlan delete profile DETE-BYOx"
        startInfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(startInfo).WaitForExit()
        Threading.Thread.Sleep(500)
        startInfo.Arguments = "/c netsh wlan delete profile DETE-Guest"
        startInfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(startInfo).WaitForExit()
        Threading.Thread.Sleep(500)
        startInfo.Arguments = "/c netsh wlan delete profile DOE-BYO"
        startInfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(startInfo).WaitForExit()
        Threading.Thread.Sleep(500)
        startInfo.Arguments = "/c netsh wlan delete profile EQGUEST"
        startInfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(startInfo).WaitForExit()
        Threading.Thread.Sleep(500)
        Dim myOutput As String
        ' Running netsh directly with UseShellExecute off is what allows StandardOutput to be
        ' redirected. ReadToEnd is called before WaitForExit so a full output pipe cannot block
        ' the child process.
        netshProcess.StartInfo.CreateNoWindow = True
        netshProcess.StartInfo.FileName = "netsh"
        netshProcess.StartInfo.Arguments = "wlan show interfaces"
        netshProcess.StartInfo.RedirectStandardOutput = True
        netshProcess.StartInfo.UseShellExecute = False
        netshProcess.Start()
        myOutput = netshProcess.StandardOutput.ReadToEnd
        netshProcess.WaitForExit()
        ' The current connection is dropped only when the interface listing mentions neither name.
        ' This is a substring test, so a profile such as "iDET 2" also counts as a match. The
        ' disconnect is issued three times, 250 ms apart.
        If Not myOutput.Contains("iDET") Then
            If Not myOutput.Contains("EQNET") Then
                start2Info.Arguments = "/c netsh wlan disconnect"
                start2Info.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(start2Info).WaitForExit()
                System.Threading.Thread.Sleep(250)
                start2Info.Arguments = "/c netsh wlan disconnect"
                start2Info.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(start2Info).WaitForExit()
                System.Threading.Thread.Sleep(250)
                start2Info.Arguments = "/c netsh wlan disconnect"
                start2Info.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(start2Info).WaitForExit()
                System.Threading.Thread.Sleep(250)
            End If

        End If

        ' Leftover credential files from earlier runs are cleared here and again a few lines
        ' below, so no filled-in copy stays on disk between sessions.
        If (My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Credentials.xml")) Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Credentials.xml")
        End If

        If My.Computer.FileSystem.FileExists("C:\Users\" & userParts(1) & "\AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Startup\startup.vbs") Then
            My.Computer.FileSystem.DeleteFile("C:\Users\" & userParts(1) & "\AppData\Roaming\Microsoft\Windows\Start Menu\Programs\Startup\startup.vbs")


            startInfo.Arguments = "/c cmdkey /delete:proxy1.site.example"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()

            startInfo.Arguments = "/c cmdkey /delete:proxy2.site.example"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            startInfo.Arguments = "/c netsh wlan delete profile QDETA-X"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Refresh()
            startInfo.Arguments = "/c netsh wlan delete profile iDET"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Refresh()
            startInfo.Arguments = "/c netsh wlan delete profile ""iDET 2"""
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Refresh()

        End If

        ' A filled credential file left behind by an interrupted connection attempt is removed
        ' before a new one can be written.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\HostUserCredentials.xml") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\HostUserCredentials.xml")
        End If

        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Run.vbs") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Run.vbs")
        End If

        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Startup.vbs") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Startup.vbs")
        End If

        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Av.txt") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Av.txt")
        End If
        ToolStripStatusLabel1.Text = ""
        ' The copy goes through cmd with both paths wrapped by CmdQuote, so spaces in the
        ' executable or desktop path survive.
        If Not My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.Desktop & "\BYOX_Connect.exe") Then
            start2Info.Arguments = "/C Copy " & CmdQuote(Application.ExecutablePath) & " " & CmdQuote(My.Computer.FileSystem.SpecialDirectories.Desktop & "\BYOX_Connect.exe")
            start2Info.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(start2Info).WaitForExit()
        Else
            Dim FSO As IWshRuntimeLibrary.FileSystemObject
            FSO = New FileSystemObject
            Dim ver As String = Nothing
            ver = FSO.GetFileVersion(My.Computer.FileSystem.SpecialDirectories.Desktop & "\BYOX_Connect.exe")

            If My.Application.Info.Version.ToString <> ver Then
                If Application.ExecutablePath <> My.Computer.FileSystem.SpecialDirectories.Desktop & "\BYOX_Connect.exe" Then
                    My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.SpecialDirectories.Desktop & "\BYOX_Connect.exe")
                    System.Threading.Thread.Sleep(250)
                    Refresh()
                    start2Info.Arguments = "/C Copy " & CmdQuote(Application.ExecutablePath) & " " & CmdQuote(My.Computer.FileSystem.SpecialDirectories.Desktop & "\BYOX_Connect.exe")
                    start2Info.WindowStyle = ProcessWindowStyle.Hidden
                    Process.Start(start2Info).WaitForExit()
                End If
            End If
        End If
        ToolStripStatusLabel1.Text = "Checking for VPN"
        ' CheckForVPN may launch uninstallers, minimising the form while they run, before the
        ' status line is cleared.
        CheckForVPN()
        ToolStripStatusLabel1.Text = ""
        Me.WindowState = FormWindowState.Normal
        Me.Activate()


        UsernameInput.Focus()


    End Sub

    ''' <summary>
    ''' The main Connect button stays disabled while the modal dialog is open and is re-enabled only
    ''' once ShowDialog returns.
    ''' </summary>
    Private Sub Reset_Click(sender As Object, e As EventArgs) Handles Reset.Click
        ToolStripStatusLabel1.Text = "Resetting Password"
        Button1.Enabled = False
        Me.SendToBack()
        Me.WindowState = FormWindowState.Minimized
        Splash.Show()
        Form2.ShowDialog()

        Refresh()
        Button1.Enabled = True
        ToolStripStatusLabel1.Text = ""
    End Sub
    ''' <summary>
    ''' Strips an address-style suffix, so "abc1@school" becomes "abc1". The shortened name is
    ''' written back into the box and is what every later step uses.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If UsernameInput.Text.Contains("@") Then
            UsernameInput.Text = UsernameInput.Text.Substring(0, UsernameInput.Text.IndexOf("@"))
        End If
        ' The non-short-circuit And still only checks that both boxes are non-empty. Content is
        ' not validated here.
        If UsernameInput.TextLength > 0 And PasswordInput.TextLength > 0 Then

            Dim startInfo As New ProcessStartInfo()
            startInfo.FileName = "C:\WINDOWS\system32\cmd"

            ' connectToNetwork maps O: first for every user, so an existing O: drive is treated as
            ' a sign that this flow has already run.
            If My.Computer.FileSystem.DirectoryExists("O:\") Then
                ToolStripStatusLabel1.Text = "Drive Found"
                MsgBox("This process has already run or please remove your USB Device.")
            Else
                ' Both branches do the same work. The whole connection flow runs synchronously
                ' inside AUPolicy, so the status reset after this block happens only after it
                ' returns, and possibly after the form has closed.
                If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\EAPHostUserCredentials.xml") Then
                    ToolStripStatusLabel1.Text = "Connecting..."
                    UsernameInput.Enabled = False
                    PasswordInput.Enabled = False
                    AUPolicy()
                Else
                    ToolStripStatusLabel1.Text = "Connecting..."
                    UsernameInput.Enabled = False
                    PasswordInput.Enabled = False
                    AUPolicy()
                End If
            End If
        Else
            ToolStripStatusLabel1.Text = "No Details Entered"
            MsgBox("Please enter your network Username & Password!")
        End If

        ToolStripStatusLabel1.Text = ""

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Form3 is shown modelessly and on top. This handler does not re-enable the main button it
    ''' disables.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ToolStripStatusLabel1.Text = "Settings"
        Button1.Enabled = False
        Form3.Show()
        Form3.BringToFront()
        Form3.TopMost = True
        Me.SendToBack()
        Me.WindowState = FormWindowState.Minimized

    End Sub
    ''' <summary>
    ''' Shows the usage agreement. Yes continues the flow, and any other answer re-enables the
    ''' inputs so the user can try again.
    ''' </summary>
    Private Sub AUPolicy()
        Dim agreement As DialogResult = MessageBox.Show("Warning

The Department of Education And Training's computer network and Information, Communication and Technology (ICT) facilities are available only for approved users for approved purposes. Different users are allowed different types of access.

When using the network and facilities you must act at all times lawfully and in line with the rules that apply to you:

E.g. for staff - the Code of Conduct (http://www.department.example/corporate/codeofconduct/), and all other staff and ICT policies;

E.g. for students - the Code of School Behaviour (http://www.department.example/studentservices/behaviour/), the TAFE Student Rules (http://www.institute.example/resources/pdf/student_rules.pdf) and the rules of your school or TAFE institute.

Unauthorised use may result in disciplinary action being taken against you.

If the Department reasonably suspects you are using the network and facilities in a manner that constitutes a crime, the Department will refer the matter to the police.

Your use of the network, including your use of the Internet and email is monitored by Information and Technologies Branch and any wrongdoing can be traced.   Information you enter, access and store in the Department's network can be accessed by the Department.

If you need more information about acceptable use of the Department's ICT Network and facilities, contact your Teacher, Principal, Manager or Director.

To show that you have read this message and understand how to behave when using the Department's network, please click the 'YES' button below.  If you do not agree, do not proceed further.", "You are now connecting to the DET Enterprise Network.", MessageBoxButtons.YesNo)
        If agreement = DialogResult.Yes Then
            ToolStripStatusLabel1.Text = "Accepted Agreement..."

            ' Holding Ctrl when the agreement is accepted bypasses DetectAV and goes straight to
            ' writing the credentials, leaving AntiVirus unset.
            If My.Computer.Keyboard.CtrlKeyDown Then
                Call WriteXMLFile()
            Else
                DetectAV()

            End If

        Else
            UsernameInput.Enabled = True
            PasswordInput.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Reads security product entries from the SecurityCenter2 WMI namespace. Finding no matching
    ''' entry shows a message and stops the flow before any connection work.
    ''' </summary>
    Private Sub DetectAV()
        Dim NamespacePath As String = "root\SecurityCenter2"
        Dim Query As String = "SELECT * FROM AntivirusProduct"

        Dim AntiVirusSearcher As New ManagementObjectSearcher(NamespacePath, Query)
        Dim AntivirusObject As ManagementObject

        Dim ProductState As String

        For Each AntivirusObject In AntiVirusSearcher.Get
            ' Hex receives the decimal text of ProductState and converts it through implicit
            ' numeric conversion. For example, 397312 becomes "61000".
            ProductState = Hex(AntivirusObject.Properties("ProductState").Value.ToString)

            ' The second and third hex digits are compared. For "61000", Mid gives "10", so the
            ' product name is recorded. The loop does not exit, so the last matching product
            ' overwrites earlier ones. The 00/01 branch deliberately leaves AntiVirus unchanged.
            If Mid(ProductState, 2, 2) = "10" Or Mid(ProductState, 2, 2) = "11" Then
                AntiVirus = AntivirusObject.Properties("displayName").Value.ToString

            ElseIf Mid(ProductState, 2, 2) = "00" Or Mid(ProductState, 2, 2) = "01" Then


            End If
        Next
        ' An AntiVirus field that was never set compares equal to "" under late-bound string
        ' comparison, so the unset case also shows the message.
        If AntiVirus = "" Then
            MessageBox.Show("No Anti-virus found, You are required to have an Anti-Virus software installed.")
        Else
            Call WriteXMLFile()
        End If
    End Sub

    ''' <summary>
    ''' Fills the tokens in the template written by Load and saves the result under a separate name.
    ''' WirelessConnect hands that file to the helper executable, and connectToNetwork deletes it
    ''' whether or not the connection succeeds. The values are inserted as plain text.
    ''' </summary>
    Public Sub WriteXMLFile()
        Dim newText As String

        newText = My.Computer.FileSystem.ReadAllText("C:\ProgramData\Connect\EAPHostUserCredentials.xml") _
        .Replace("|UsernameInput|", UsernameInput.Text) _
        .Replace("|PasswordInput|", PasswordInput.Text).Replace("|Domain|", Domain)

        'Save modified input file to output
        My.Computer.FileSystem.WriteAllText("C:\ProgramData\Connect\HostUserCredentials.xml", newText, False)

        Call connectToNetwork()
    End Sub

    ''' <summary>
    ''' With On Error Resume Next, any failing statement is skipped and the next one runs. An
    ''' exception thrown inside a called Sub without its own handler therefore ends that Sub and the
    ''' flow carries on from the next line here.
    ''' </summary>
    Public Sub connectToNetwork()
        On Error Resume Next

        'Updating GUI
        Dim startInfo As New ProcessStartInfo()
        startInfo.FileName = "C:\WINDOWS\system32\cmd"

        ToolStripStatusLabel1.Text = "Checking Network..."


        ' Zero means the network was available and the configured ping address answered. Every
        ' other result takes the cleanup branch at the bottom and closes the form.
        If WirelessConnect() = 0 Then

            ToolStripStatusLabel1.Text = "Network Connected..."
            ' Old printer settings and the existing printer connection are removed before the
            ' printer is added again later in this method.
            RemovePrinterSettings()
            RemovePrinter()

            ' Stored proxy credentials and every existing drive mapping are deleted first, so the
            ' mappings and proxy entries below are created fresh with the credentials just
            ' entered.
            startInfo.Arguments = "/c cmdkey /delete:proxy1.site.example"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()

            startInfo.Arguments = "/c cmdkey /delete:proxy2.site.example"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Threading.Thread.Sleep(500)
            startInfo.Arguments = "/c net use * /Delete /Y"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Threading.Thread.Sleep(500)
            ToolStripStatusLabel1.Text = "Proxy Settings..."


            ' CmdQuote wraps the user name and password in double quotes, so spaces or quote
            ' characters in them cannot split the cmd arguments.
            startInfo.Arguments = "/c cmdkey /generic:proxy1.site.example /User:" & CmdQuote(UsernameInput.Text) & " /Pass:" & CmdQuote(PasswordInput.Text)
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()


            startInfo.Arguments = "/c cmdkey /generic:proxy2.site.example /User:" & CmdQuote(UsernameInput.Text) & " /Pass:" & CmdQuote(PasswordInput.Text)
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()

            Dim objFSO = CreateObject("Scripting.FileSystemObject")

            ToolStripStatusLabel1.Text = "Network Drives..."

            ' O: is mapped for everyone. The staff test below then relies on whether a staff-only
            ' folder is reachable with these same credentials.
            startInfo.Arguments = "/c net use O: \\files2.site.example\Data\Student " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            ' FolderExists on the UNC path returns False when the folder cannot be reached, so any
            ' account without access takes the student branch.
            Dim isStaff = objFSO.FolderExists("\\files2.site.example\Data\Staff\_ICT_Dbs")

            If isStaff Then
                ToolStripStatusLabel1.Text = "Adding Staff Drives..."
                startInfo.Arguments = "/c net use H: " & CmdQuote("\\files1.site.example\" & UsernameInput.Text & "$\My Documents") & " " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use S: \\files2.site.example\Data\Staff " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use Q: \\apps1.site.example\Apps " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use Z: \\files1.site.example\Data\SelfHelp " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use N: \\files2.site.example\NewsLetter " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use T: \\media.site.example\CDApps$ " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use Y: \\print.site.example\PCClient\win " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()
                ToolStripStatusLabel1.Text = "Creating Shortcuts"
                Threading.Thread.Sleep(500)


                ' StaffShortcuts starts its script without waiting, so it may still be running
                ' while the next steps proceed.
                Call StaffShortcuts()

                ToolStripStatusLabel1.Text = "Checking Display Drivers..."

                Call DisplayLink()

            Else
                ' Students get H:, Z:, N:, T: and Y:, while staff additionally get S: and Q:. Z:
                ' points to a different share in each branch.
                ToolStripStatusLabel1.Text = "Adding Student Drives..."
                startInfo.Arguments = "/c net use H: " & CmdQuote("\\files1.site.example\" & UsernameInput.Text & "$\My Documents") & " " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use Z: \\apps2.site.example\Apps\Install " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use N: \\files2.site.example\NewsLetter " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use T: \\media.site.example\CDApps$ " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()

                startInfo.Arguments = "/c net use Y: \\print.site.example\PCClient\win " & CmdQuote(PasswordInput.Text) & " /USER:" & CmdQuote("SOC\" & UsernameInput.Text)
                startInfo.WindowStyle = ProcessWindowStyle.Hidden
                Process.Start(startInfo).WaitForExit()
                ToolStripStatusLabel1.Text = "Creating Shortcuts"
                Threading.Thread.Sleep(500)

                ' Like the staff version, this starts its script and returns without waiting for
                ' it to finish.
                Call Createshortcuts()


            End If
            ToolStripStatusLabel1.Text = "Log file Created..."
            Threading.Thread.Sleep(500)
            ' The steps run in a fixed order with short pauses between them. LogExport, Printer,
            ' CheckOffice, the print client, drive labelling and shortcut copying all run against
            ' the drives just mapped.
            Call LogExport()
            Threading.Thread.Sleep(500)
            ToolStripStatusLabel1.Text = "Printer installing..."
            Call Printer()
            Threading.Thread.Sleep(500)
            ToolStripStatusLabel1.Text = "Checking Office"
            Call CheckOffice()
            Threading.Thread.Sleep(500)
            ToolStripStatusLabel1.Text = "Papercut..."
            Call PaperCut()
            ToolStripStatusLabel1.Text = "Renaming Network Drives"
            Threading.Thread.Sleep(500)
            Call RenameNetwork()
            ToolStripStatusLabel1.Text = "Adding Shortcuts"

            Call CheckDesktopIcons()
            ' The filled credential file is no longer needed once the connection and drives are
            ' set up.
            If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\HostUserCredentials.xml") Then
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\HostUserCredentials.xml")
            End If

            ToolStripStatusLabel1.Text = ""

            ' SecondGo assigns Year_Level in every branch, so the loop normally ends after one
            ' call. Further passes, 750 ms apart and up to 20 in total, happen only when SecondGo
            ' throws and On Error Resume Next continues with the loop.
            For Z As Integer = 0 To 19
                If Year_Level <> "" Then
                    Exit For
                End If
                Threading.Thread.Sleep(750)
                Call SecondGo()

            Next

            ' SecondGo checks only student folders, so staff accounts come back as "Not Found" and
            ' also reach CheckNaplan.
            If Year_Level = "Year 7" Or Year_Level = "Year 9" Or Year_Level = "Not Found" Then
                Call CheckNaplan()

            End If

            ' An exact, case-sensitive match against the WMI printer names. When it is absent, the
            ' PowerShell-based installation runs as a second attempt.
            Dim printerName As String = "P2150FollowU"
            Dim installedPrinters As List(Of String) = GetInstalledPrinters()

            If installedPrinters.Contains(printerName) Then
            Else
                Call SecondPrinterInstallation()
            End If

            ' Y: was mapped earlier for the print client to start from, and it is removed again
            ' here.
            Call RemoveYDrive()

            ToolStripStatusLabel1.Text = "Checking VLC Player"
            CheckVLCPlayer()

            ' Printer runs a second time after the fallback installation, re-adding the connection
            ' and setting it as default again.
            Call Printer()

            ToolStripStatusLabel1.Text = "Updating..."
            ' CheckForUpdate ends the application when a different version is published on the
            ' share, so the cleanup below runs only when no update was started.
            CheckForUpdate()


            Threading.Thread.Sleep(500)
            UsernameInput.Enabled = True
            PasswordInput.Enabled = True

            UsernameInput.Text = Nothing
            PasswordInput.Text = Nothing
            ' The entered credentials are wiped from the boxes before the form closes, on both
            ' success and failure.
            Me.Close()
        Else
            If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\HostUserCredentials.xml") Then
                My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\HostUserCredentials.xml")
            End If

            UsernameInput.Enabled = True
            PasswordInput.Enabled = True

            UsernameInput.Text = Nothing
            PasswordInput.Text = Nothing
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns 0 when a network is available and the configured ping address answers, and 1 when a
    ''' network is available but the ping fails. With no network at all, old profiles are deleted,
    ''' the helper adds the new profile, and availability is checked up to three more times. In the
    ''' worst case the pauses alone add up to about 31.5 seconds, all on the UI thread.
    ''' </summary>
    Private Function WirelessConnect() As Integer
        Dim startInfo As New ProcessStartInfo()
        startInfo.FileName = "C:\WINDOWS\system32\cmd"
        ' Button1 is disabled for the whole attempt and re-enabled here only on the final failure
        ' path.
        Button1.Enabled = False
        If My.Computer.Network.IsAvailable = True Then
            If My.Computer.Network.Ping(My.Settings.PingAddress) Then
                UsernameInput.Enabled = True
                PasswordInput.Enabled = True
                Me.Refresh()
                Return 0
            Else
                Return 1
            End If

        Else
            ToolStripStatusLabel1.Text = "Removing Network..."
            Refresh()
            startInfo.Arguments = "/c netsh wlan delete profile QDETA-X"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Threading.Thread.Sleep(1500)
            Refresh()
            startInfo.Arguments = "/c netsh wlan delete profile iDET"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Threading.Thread.Sleep(1500)
            Refresh()
            startInfo.Arguments = "/c netsh wlan delete profile ""iDET 2"""
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Threading.Thread.Sleep(1500)
            Refresh()
            startInfo.Arguments = "/c netsh wlan delete profile DOE-BYO"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Threading.Thread.Sleep(1500)
            startInfo.Arguments = "/c netsh wlan delete profile EQGUEST"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Threading.Thread.Sleep(1500)
            Refresh()
            ToolStripStatusLabel1.Text = "Adding Network..."
            Refresh()
            ' The helper executable receives the profile name, the filled credential file and the
            ' profile XML, in that order. This is why WriteXMLFile must run before this method.
            startInfo.Arguments = "/c  C:\ProgramData\Connect\ConsoleApplication1.exe iDET C:\ProgramData\Connect\HostUserCredentials.xml C:\ProgramData\Connect\iDET.xml"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            ' A fixed four-second wait gives the new profile time to connect before availability
            ' is tested again.
            Threading.Thread.Sleep(4000)

            Refresh()

            ToolStripStatusLabel1.Text = "Checking Network..."
            ' The same two-level test repeats after each wait. Once a network is detected, a
            ' failed ping returns 1 immediately instead of waiting for further retries.
            If My.Computer.Network.IsAvailable = True Then
                If My.Computer.Network.Ping(My.Settings.PingAddress) Then
                    UsernameInput.Enabled = True
                    PasswordInput.Enabled = True
                    Refresh()
                    Return 0
                Else
                    Return 1
                End If

            Else
                ToolStripStatusLabel1.Text = "Re-trying Network..."
                Threading.Thread.Sleep(10000)
                If My.Computer.Network.IsAvailable = True Then
                    If My.Computer.Network.Ping(My.Settings.PingAddress) Then
                        UsernameInput.Enabled = True
                        PasswordInput.Enabled = True
                        Refresh()
                        Return 0
                    Else
                        Return 1
                    End If

                Else
                    ToolStripStatusLabel1.Text = "Last Retry..."
                    Threading.Thread.Sleep(10000)
                    If My.Computer.Network.IsAvailable = True Then
                        If My.Computer.Network.Ping(My.Settings.PingAddress) Then
                            UsernameInput.Enabled = True
                            PasswordInput.Enabled = True
                            Refresh()
                            Return 0
                        Else
                            Return 1
                        End If

                    Else
                        ' Returns -1 when the user acknowledges the failure box with OK.
                        ToolStripStatusLabel1.Text = "Failed to connect"
                        Button1.Enabled = True
                        Button1.Refresh()
                        If MsgBoxResult.Ok = MsgBox("Failed To connect, Please check wireless Is On & open BYOX Connect App") Then
                            Return -1

                        End If

                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Runs the extracted Removal.ps1 with the execution policy bypassed and waits for it, followed
    ''' by a fixed ten-second pause before the printer connection is deleted.
    ''' </summary>
    Private Sub RemovePrinterSettings()
        ToolStripStatusLabel1.Text = "Removing Printer Settings..."
        Refresh()
        Dim psi As New ProcessStartInfo

        psi.FileName = System.Environment.SystemDirectory + "\WindowsPowershell\v1.0\powershell.exe"
        psi.Arguments = "powershell -ExecutionPolicy ByPass -File C:\ProgramData\Connect\Removal.ps1"
        psi.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(psi).WaitForExit()

        Threading.Thread.Sleep(10000)
    End Sub

    ''' <summary>
    ''' The Win32 call's return value is not examined, so only an exception raised by the call
    ''' itself leads to the support email.
    ''' </summary>
    Private Sub RemovePrinter()
        Dim printerName As String = "\\print.site.example\P2150FollowU"

        Try
            ' Delete the printer
            DeletePrinterConnection(printerName)

        Catch ex As Exception
            ' Handle any other exceptions
            Dim errorMessage As String = $"Unknown error occurred while removing printer. Error code: {ex.ToString()}"

            SendEmail("it.support@site.example", "Printer Removal Failed", "Username: " & UsernameInput.Text & "<br/> " & errorMessage)

        End Try

    End Sub
    ''' <summary>
    ''' The projector software installer is offered only when its UI executable is missing from
    ''' Program Files. The form is pushed back so the question and installer appear in front of it.
    ''' </summary>
    Private Sub DisplayLink()
        If My.Computer.FileSystem.FileExists("C:\Program Files\DisplayLink Core Software\DisplayLinkUI.exe") Then

        Else
            Me.SendToBack()
            DisplayLinkInstaller()
            Me.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' The installer is taken from the "files" folder under FileLocation and run with /passive
    ''' through InstallSoftware.
    ''' </summary>
    Private Sub DisplayLinkInstaller()
        Dim osversion As Version = Environment.OSVersion.Version

        Dim installerPath As String = IO.Path.Combine(FileLocation, "files", "DisplayLink11.4.exe")
        Dim arguments As String = "/passive"

        ' Check Windows version and install software accordingly
        Dim installAnswer As DialogResult = MessageBox.Show("Please install Projector Software?", "Projector Installation...", MessageBoxButtons.YesNo)
        If installAnswer = DialogResult.Yes Then

            ' Only OS version 6.1 or 6.2, as reported by Environment.OSVersion, runs the
            ' installer. Any other version, such as 10.0, shows the contact message instead.
            If osversion.Major = 6 Then
                If osversion.Minor = 1 OrElse osversion.Minor = 2 Then
                    InstallSoftware(installerPath, arguments)
                    MessageBox.Show("Completed installation")
                    Return
                End If
            End If
            MessageBox.Show("Windows Version " & osversion.ToString() & " Not Found. Please contact the IT Department on ext. 100")
        End If
    End Sub

    ''' <summary>
    ''' The PowerShell script runs straight from the network share. Process.Start is not waited on,
    ''' so this returns as soon as the process launches.
    ''' </summary>
    Private Sub StaffShortcuts()
        Dim psi As New ProcessStartInfo

        psi.FileName = System.Environment.SystemDirectory + "\WindowsPowershell\v1.0\powershell.exe"
        psi.Arguments = "powershell -ExecutionPolicy ByPass -File \\apps2.site.example\Apps\Install\files\Scripts\Create_Staff_Shortcuts.ps1"
        psi.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(psi)
    End Sub


    Public Sub Createshortcuts()
        Dim psi As New ProcessStartInfo

        psi.FileName = System.Environment.SystemDirectory + "\WindowsPowershell\v1.0\powershell.exe"
        psi.Arguments = "powershell -ExecutionPolicy ByPass -File \\apps2.site.example\Apps\Install\files\Scripts\Create_Student_Shortcuts.ps1"
        psi.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(psi)
    End Sub


    ''' <summary>
    ''' Gathers hardware and network details through WMI and the shell network object, works out a
    ''' year level from folder access, and inserts rows into tblBYOX. Any exception in the insert
    ''' loop sends a support email and skips the remaining rows. The Finally block closes the
    ''' connection in every case.
    ''' </summary>
    Private Sub LogExport()
        Dim objWscriptNetwork
        Dim objNIC As Object
        Dim objWMIService As Object
        Dim strComputer As String = "."

        objWscriptNetwork = CreateObject("Wscript.Network")
        Dim oWMIHost As String = "winmgmts:{impersonationLevel=impersonate}!//" & strComputer
        Dim computerSystems = GetObject("winmgmts:{impersonationLevel=impersonate}!\\.\root\cimv2").InstancesOf("Win32_ComputerSystem")
        objWMIService = GetObject("winmgmts:\\" & strComputer & "\root\cimv2")

        Dim biosItems = GetObject(oWMIHost).InstancesOf("Win32_BIOS")
        Dim logUsername As String = UsernameInput.Text
        Dim memoryItems = GetObject("winmgmts:").InstancesOf("Win32_PhysicalMemory")
        Dim networkAdapters = GetObject("winmgmts:").InstancesOf("Win32_NetworkAdapterConfiguration")
        Dim objItem As Object
        Dim processors As Object
        Dim processor As Object

        processors = objWMIService.ExecQuery("Select * from Win32_Processor")

        Dim bios As Object
        Dim runDate As Date = DateAndTime.Now()
        ' OSFullName comes from My.Computer.Info, while the computer name comes from the shell
        ' network object created above.
        Dim Computer_OS = My.Computer.Info.OSFullName
        Dim Computer = objWscriptNetwork.Computername

        Dim objFSO = CreateObject("Scripting.FileSystemObject")


        Dim ram, capacityMB As Object
        Dim mcaddress As Object
        Dim ipadd As Object

        Dim conn As System.Data.SqlClient.SqlConnection
        conn = New SqlClient.SqlConnection("server=apps2.site.example\SQLAPPS;uid=pub;pwd=<password>;database=LogData")

        Dim runYear = runDate.ToString("yyyy")

        Dim cmdIns As New System.Data.SqlClient.SqlCommand

        ' This local year level is separate from the Year_Level field filled by SecondGo. It is
        ' used only for the log row and also recognises staff.
        Dim yearLevel As String = "Not Found"
        ' Reports "64" only when the operating system is 64-bit, whatever the bitness of this
        ' process.
        Dim osBit = "32"

        If Environment.Is64BitOperatingSystem Then
            osBit = "64"
        End If


        ' Capacity is in bytes, so each module adds its size in MB. Two 8 GiB modules add 8192
        ' twice, giving 16384. ram starts as Nothing, which late-bound addition treats as zero.
        For Each objItem In memoryItems
            capacityMB = objItem.capacity / 1024 / 1024
            ram += capacityMB
        Next


        ' An empty user box still produces a row, with Username recorded as "Missing".
        If logUsername = "" Then
            logUsername = "Missing"
        End If

        ' The checks run in order and the first reachable folder wins. Staff is tested first, and
        ' with no match the value stays "Not Found".
        If objFSO.FolderExists("\\files2.site.example\Data\Staff\__School Templates") Then
            yearLevel = "Staff"
        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 7\BYOx") Then
            yearLevel = "Year 7"
        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 8\BYOx") Then
            yearLevel = "Year 8"


        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 9\BYOx") Then
            yearLevel = "Year 9"
        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 10\BYOx") Then
            yearLevel = "Year 10"
        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 11\BYOx") Then
            yearLevel = "Year 11"

        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 12\BYOx") Then
            yearLevel = "Year 12"
        End If

        Try

            ' The nested loops insert one row for every combination of BIOS entry, computer
            ' system, processor and IP-enabled adapter. On a typical machine with one of each and
            ' two enabled adapters, that is two rows.
            For Each bios In biosItems

                For Each objItem In computerSystems

                    For Each objNIC In networkAdapters

                        For Each processor In processors


                            If objNIC.IPEnabled Then
                                ' Only the first address in the adapter's IPAddress array is
                                ' logged.
                                ipadd = objNIC.IPAddress(0)
                                mcaddress = objNIC.MACAddress

                                cmdIns.CommandText = "INSERT INTO tblBYOX (Device_Name, Brand, Model, Serial, CPU, RAM, IP_Address, Username, Year_Level, AntiVirus, Operating_System, OSBit, Run_Date, Time, Year, MAC, Version) VALUES (@Device_Name, @Brand, @Model, @Serial, @CPU, @RAM, @IP_Address, @Username, @Year_Level, @AntiVirus, @Operating_System, @OSBit, @Run_Date, @Time, @Year, @MAC, @Version)"
                                ' The parameters are cleared before each row because the same
                                ' command object is reused inside the loops.
                                cmdIns.Parameters.Clear()
                                cmdIns.Parameters.AddWithValue("@Device_Name", CStr(Computer))
                                cmdIns.Parameters.AddWithValue("@Brand", CStr(objItem.Manufacturer))
                                cmdIns.Parameters.AddWithValue("@Model", CStr(objItem.Model))
                                cmdIns.Parameters.AddWithValue("@Serial", CStr(bios.SerialNumber))
                                cmdIns.Parameters.AddWithValue("@CPU", CStr(processor.Name))
                                cmdIns.Parameters.AddWithValue("@RAM", CStr(ram))
                                cmdIns.Parameters.AddWithValue("@IP_Address", CStr(ipadd))
                                cmdIns.Parameters.AddWithValue("@Username", logUsername)
                                cmdIns.Parameters.AddWithValue("@Year_Level", yearLevel)
                                cmdIns.Parameters.AddWithValue("@AntiVirus", CStr(AntiVirus))
                                cmdIns.Parameters.AddWithValue("@Operating_System", CStr(Computer_OS))
                                cmdIns.Parameters.AddWithValue("@OSBit", CStr(osBit))
                                ' Date and time are stored as formatted text, for example
                                ' "2024-03-05" and "14:07", taken from the single moment captured
                                ' at the start of the method.
                                cmdIns.Parameters.AddWithValue("@Run_Date", runDate.ToString("yyyy-MM-dd"))
                                cmdIns.Parameters.AddWithValue("@Time", runDate.ToString("HH:mm"))
                                cmdIns.Parameters.AddWithValue("@Year", runYear)
                                cmdIns.Parameters.AddWithValue("@MAC", CStr(mcaddress))
                                cmdIns.Parameters.AddWithValue("@Version", versionNumber)

                                ' The connection is opened and closed around each single insert.
                                cmdIns.Connection = conn
                                conn.Open()
                                cmdIns.ExecuteNonQuery()
                                conn.Close()

                            End If
                        Next

                    Next

                Next

            Next

        Catch ex As Exception


            ' The support email carries only the exception message and the version text shown on
            ' the form.
            Call SendEmail("it.support@site.example", "BYOX_Connect Error: SQL", "Username: " & UsernameInput.Text & "<br/> Version:  " & VersionLabel.Text & "<br />SQL Insert Error. <br />" & ex.Message)
        Finally
            conn.Close()
        End Try

        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Av.txt") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Av.txt")
        End If
    End Sub

    ''' <summary>
    ''' Adds the printer connection through the winspool call, then makes it the default through
    ''' WMI. SetDefaultPrinter has its own handler, so this Catch sees only failures of the
    ''' connection call.
    ''' </summary>
    Private Sub Printer()
        ' The printer share name to add.
        ' MUST be in the form "\\computername\printershare"
        Dim printerName As String = "\\print.site.example\P2150FollowU"

        Try

            ' Call the printer installation
            AddPrinterConnection(printerName)
            SetDefaultPrinter(printerName)

        Catch ex As Exception
            ' Handle any other exceptions
            Dim errorMessage As String = $"Unknown error occurred while installing printer. Error code: {ex.ToString()}"
            SendEmail("it.support@site.example", "Printer Installation Failed", "Username: " & UsernameInput.Text & "<br/> " & errorMessage)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the Win32_Printer entry by name and makes the first match the default. With no match
    ''' the loop body never runs and nothing changes.
    ''' </summary>
    Private Sub SetDefaultPrinter(ByVal printerName As String)
        Try
            ' WQL treats backslash as an escape character, so each one is doubled. A name such as
            ' \\srv\q becomes \\\\srv\\q in the query.
            Dim query As String = String.Format("SELECT * FROM Win32_Printer WHERE Name = '{0}'", printerName.Replace("\", "\\"))
            Dim searcher As New ManagementObjectSearcher(query)
            For Each printerObject As ManagementObject In searcher.Get()
                printerObject.InvokeMethod("SetDefaultPrinter", Nothing)
                Exit For
            Next
        Catch ex As Exception
            Call SendEmail("it.support@site.example", "Printer Installation Failed", "Username: " & UsernameInput.Text & "<br/> " & ex.Message)
            ToolStripStatusLabel1.Text = "Failed Printer Installation..."
        End Try
    End Sub

    ''' <summary>
    ''' Runs Printer.ps1 with the entered credentials and waits for it, then sets the printer as
    ''' default using its bare name rather than the \\server\share form.
    ''' </summary>
    Private Sub SecondPrinterInstallation()
        ToolStripStatusLabel1.Text = "Removing Printer Settings..."
        Refresh()

        Dim psi As New ProcessStartInfo

        psi.FileName = System.Environment.SystemDirectory + "\WindowsPowershell\v1.0\powershell.exe"
        ' PsQuote wraps each value in single quotes and doubles any embedded quote characters, so
        ' a password containing an apostrophe still arrives as one argument.
        psi.Arguments = "powershell -ExecutionPolicy ByPass -File C:\ProgramData\Connect\Printer.ps1  -Username " & PsQuote(UsernameInput.Text) & " -Password " & PsQuote(PasswordInput.Text) & ""
        psi.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(psi).WaitForExit()


        ToolStripStatusLabel1.Text = "Setting Default Printer"
        ' Set the printer as the default printer
        Dim printerName As String = "P2150FollowU"
        Try
            Dim query As String = String.Format("SELECT * FROM Win32_Printer WHERE Name = '{0}'", printerName.Replace("\", "\\"))
            Dim searcher As New ManagementObjectSearcher(query)
            For Each printerObject As ManagementObject In searcher.Get()
                printerObject.InvokeMethod("SetDefaultPrinter", Nothing)
                Exit For
            Next
        Catch ex As Exception
            ' Failures in this step are reported to a different address than the other printer
            ' errors.
            Call SendEmail("developer@site.example", "Second Printer Default Failed", "Username: " & UsernameInput.Text & "<br/> " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Office counts as installed when the COM class can be created. Any failure, including an
    ''' unregistered class, counts as not installed and offers the installer.
    ''' </summary>
    Private Sub CheckOffice()
        Try

            Dim wrdApp
            wrdApp = CreateObject("Word.Application")
            bInstalled = True
            wrdApp.Quit()
        Catch
            bInstalled = False
            Call OfficeInstaller()
        End Try
    End Sub
    ''' <summary>
    ''' A second COM object is created at the start and quit at the end. The batch installer runs
    ''' hidden from FileLocation and is waited on, with the form minimised while it runs.
    ''' </summary>
    Private Sub OfficeInstaller()

        Dim objIE
        objIE = CreateObject("InternetExplorer.Application")
        Dim installAnswer As DialogResult = MessageBox.Show("OFFICE IS NOT INSTALLED! would you like to install it?", "Office Installer...", MessageBoxButtons.YesNo)
        If installAnswer = DialogResult.Yes Then
            Me.WindowState = FormWindowState.Minimized
            Dim startInfo As New ProcessStartInfo()
            startInfo.FileName = "C:\WINDOWS\system32\cmd.exe"
            ' FileLocation already ends in a backslash, for example "E:\", so appending
            ' "files\..." yields "E:\files\Install-Office365-ProPlus.bat".
            startInfo.Arguments = "/c " & FileLocation & "files\Install-Office365-ProPlus.bat"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        objIE.Quit()
    End Sub

    ''' <summary>
    ''' Starts the print client from the share with the user name as its argument and does not wait
    ''' for it.
    ''' </summary>
    Private Sub PaperCut()

        Dim startInfo As New ProcessStartInfo()
        startInfo.FileName = "C:\WINDOWS\system32\cmd"
        startInfo.Arguments = "/c \\print.site.example\PCClient\win\pc-client.exe -u " & CmdQuote(UsernameInput.Text)
        startInfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(startInfo)

    End Sub

    ''' <summary>
    ''' On Error Resume Next lets a failure on one drive, such as a drive that is not a shell
    ''' namespace, skip only that label and move on to the rest.
    ''' </summary>
    Private Sub RenameNetwork()
        On Error Resume Next

        Dim objShell
        Dim driveH, driveN, driveO, driveT, driveY, driveZ As IO.DriveInfo

        'Creates the Shell object
        objShell = CreateObject("Shell.Application")
        ' DriveInfo accepts a bare letter. IsReady is False for a letter that is not mapped, so
        ' only drives mapped in this session get their labels changed.
        driveH = New IO.DriveInfo("H")
        driveN = New IO.DriveInfo("N")
        driveO = New IO.DriveInfo("O")
        driveT = New IO.DriveInfo("T")
        driveY = New IO.DriveInfo("Y")
        driveZ = New IO.DriveInfo("Z")
        Dim driveS As IO.DriveInfo
        Dim driveQ As IO.DriveInfo
        driveS = New IO.DriveInfo("S")
        driveQ = New IO.DriveInfo("Q")

        'Sets the share name
        If driveH.IsReady Then

            objShell.NameSpace("H:").Self.Name = "My Home Drive"

        End If

        If driveN.IsReady Then
            objShell.NameSpace("N:").Self.Name = "Newsletter"

        End If


        If driveO.IsReady Then
            objShell.NameSpace("O:").Self.Name = "Student Drive"

        End If


        If driveT.IsReady Then
            objShell.NameSpace("T:").Self.Name = "TextBooks"

        End If

        If driveY.IsReady Then
            objShell.NameSpace("Y:").Self.Name = "PaperCut"

        End If

        If driveZ.IsReady Then
            objShell.NameSpace("Z:").Self.Name = "Self Repair"

        End If


        If driveS.IsReady Then
            objShell.NameSpace("S:").Self.Name = "Staff Drive"

        End If

        If driveQ.IsReady Then
            objShell.NameSpace("Q:").Self.Name = "Apps"

        End If


    End Sub

    ''' <summary>
    ''' Each missing shortcut triggers a copy of the whole Links folder with /Y. Up to three copies
    ''' run when all three shortcuts are missing, and any shortcuts already present are overwritten.
    ''' </summary>
    Public Sub CheckDesktopIcons()
        Dim startInfo As New ProcessStartInfo()
        startInfo.FileName = "C:\WINDOWS\system32\xcopy.exe"

        If Not My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.Desktop & "\ReadCloud.lnk") Then

            startInfo.Arguments = "\\apps2.site.example\Apps\Install\files\Scripts\Links\ " & CmdQuote(My.Computer.FileSystem.SpecialDirectories.Desktop) & " /Y"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()

        End If

        If Not My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.Desktop & "\Compass.lnk") Then


            startInfo.Arguments = "\\apps2.site.example\Apps\Install\files\Scripts\Links\ " & CmdQuote(My.Computer.FileSystem.SpecialDirectories.Desktop) & " /Y"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()


        End If

        If Not My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.Desktop & "\Turnitin.lnk") Then


            startInfo.Arguments = "\\apps2.site.example\Apps\Install\files\Scripts\Links\ " & CmdQuote(My.Computer.FileSystem.SpecialDirectories.Desktop) & " /Y"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()


        End If

    End Sub

    ''' <summary>
    ''' Probes the student year folders in ascending order and stores the first reachable one in
    ''' Year_Level. When none is reachable it sets "Not Found" and emails support. An exception from
    ''' FolderExists leaves Year_Level unchanged.
    ''' </summary>
    Private Sub SecondGo()
        Dim objFSO = CreateObject("Scripting.FileSystemObject")

        If objFSO.FolderExists("\\files2.site.example\Data\Student\Year 7\BYOx") Then
            Year_Level = "Year 7"
        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 8\BYOx") Then
            Year_Level = "Year 8"

        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 9\BYOx") Then
            Year_Level = "Year 9"

        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 10\BYOx") Then
            Year_Level = "Year 10"

        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 11\BYOx") Then
            Year_Level = "Year 11"

        ElseIf objFSO.FolderExists("\\files2.site.example\Data\Student\Year 12\BYOx") Then
            Year_Level = "Year 12"

        Else
            Year_Level = "Not Found"
            Call SendEmail("it.support@site.example", "BYOX_Connect Error: ", "Username: " & UsernameInput.Text & "<br/>  & Version: " & VersionLabel.Text & "<br />Second Go Error. <br /> Year Level Not Found")
        End If


        ' Av.txt is removed here as well as in Load and LogExport, so it does not survive a run.
        If My.Computer.FileSystem.FileExists("C:\ProgramData\Connect\Av.txt") Then
            My.Computer.FileSystem.DeleteFile("C:\ProgramData\Connect\Av.txt")
        End If

    End Sub

    ''' <summary>
    ''' The check only happens in January, February or March. Outside those months nothing is
    ''' installed. Inside them, a missing program or any version string different from the share
    ''' copy triggers InstallNaplan.
    ''' </summary>
    Public Sub CheckNaplan()
        Dim FSO As IWshRuntimeLibrary.FileSystemObject
        FSO = New FileSystemObject

        ToolStripStatusLabel1.Text = "Checking Naplan"


        Dim datenow As DateTime = DateTime.Now
        If datenow.Month < 4 Then
            If (My.Computer.FileSystem.FileExists("C:\Program Files (x86)\NAP Locked down browser\NAP Locked down browser.exe")) Then


                Dim currentVersion As String = Nothing
                currentVersion = FSO.GetFileVersion("\\apps2.site.example\Apps\Install\Naplan\CurrentVersion\NAP Locked down browser.exe")

                Dim installedVersion As String = Nothing
                installedVersion = FSO.GetFileVersion("C:\Program Files (x86)\NAP Locked down browser\NAP Locked down browser.exe")
                If installedVersion = currentVersion Then
                    ToolStripStatusLabel1.Text = "No Naplan Update Needed..."

                Else
                    InstallNaplan()
                End If
            Else
                InstallNaplan()

            End If
        Else
            ToolStripStatusLabel1.Text = "Naplan Is Not Required..."
        End If

    End Sub

    Public Sub InstallNaplan()

        ' The .msi path is built under FileLocation, which may be a removable drive or the network
        ' share depending on Load.
        Dim fullPath As String = IO.Path.Combine(FileLocation, "Naplan", "NAP Locked down browser.msi")
        Dim arguments As String = String.Format("/i ""{0}"" /passive /norestart", fullPath)

        Try
            Dim msiexecPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "msiexec.exe")

            ' InstallSoftware handles its own exceptions, so this Catch sees only errors raised
            ' before it is called, such as from the path calls.
            Call InstallSoftware(msiexecPath, arguments)

            ToolStripStatusLabel1.Text = "Installation Finish Naplan..."

        Catch ex As Exception
            Call SendEmail("it.support@site.example", "BYOX_Connect Error: ", "Username: " & UsernameInput.Text & "<br/>  Version: " & VersionLabel.Text & "<br />Naplan Error. <br />" & ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Waits five seconds before each removal, then drops the Y: and G: mappings. A missing mapping
    ''' only makes net use report an error in the hidden window.
    ''' </summary>
    Private Sub RemoveYDrive()
        Dim psi As New ProcessStartInfo
        psi.FileName = "C:\WINDOWS\system32\cmd"
        Threading.Thread.Sleep(5000)

        psi.Arguments = "/c net use Y: /DELETE"
        psi.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(psi).WaitForExit()

        Threading.Thread.Sleep(5000)

        psi.Arguments = "/c net use G: /DELETE"
        psi.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(psi).WaitForExit()
    End Sub
    ''' <summary>
    ''' Installs the reading app only when its executable is missing from the fixed Program Files
    ''' (x86) path.
    ''' </summary>
    Private Sub CheckReadCloud()
        ToolStripStatusLabel1.Text = "Checking Readcloud"
        Refresh()
        If (My.Computer.FileSystem.FileExists("C:\Program Files (x86)\ReadCloud\ReadCloud.exe")) Then

            ToolStripStatusLabel1.Text = "ReadCloud Installed..."
            Refresh()
        Else
            InstallReadCloud()

        End If


    End Sub

    Private Sub InstallReadCloud()

        ' The .msi is read from "files" under FileLocation. It is passed to the copied installer
        ' as an argument and is not copied itself.
        Dim fullPath As String = IO.Path.Combine(FileLocation, "files", "ReadCloud.msi")
        Dim arguments As String = String.Format("/i ""{0}"" /passive /norestart", fullPath)

        Try
            Dim msiexecPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "msiexec.exe")
            ToolStripStatusLabel1.Text = "Installing ReadCloud..."
            Refresh()
            Call InstallSoftware(msiexecPath, arguments)

            ToolStripStatusLabel1.Text = "Installation Finish ReadCloud..."
            Refresh()
        Catch ex As Exception

            Call SendEmail("it.support@site.example", "BYOX_Connect Error: ", "Username: " & UsernameInput.Text & "<br/> Version: " & VersionLabel.Text & "<br />ReadCloud Error. <br />" & ex.Message)


        End Try

    End Sub

#Region "Check VLC Media Player"
    ' Tells the user when VLC Media Player is not installed
    Public Sub CheckVLCPlayer()
        ' Only reports the missing media player; nothing is installed here.
        If Not IsVLCInstalled() Then
            MsgBox("VLC Not Installed")
        End If
    End Sub

    ' Function to check if VLC Media Player is installed
    Private Function IsVLCInstalled() As Boolean
        ' The key's presence under HKLM is the only test; its values are not read. OpenSubKey
        ' returns Nothing when the key is absent.
        Dim vlcRegistryKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\VideoLAN\VLC")
        If vlcRegistryKey IsNot Nothing Then
            vlcRegistryKey.Close()
            Return True
        End If
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Returns True when WMI returns at least one printer with exactly this name. The name is
    ''' inserted into the query as given.
    ''' </summary>
    Public Function IsPrinterInstalled(ByVal printerName As String) As Boolean
        Dim scope As New ManagementScope("\\.\root\cimv2")
        Dim query As New SelectQuery(String.Format("SELECT * FROM Win32_Printer WHERE Name='{0}'", printerName))
        Using searcher As New ManagementObjectSearcher(scope, query)
            Dim printers As ManagementObjectCollection = searcher.Get()
            If printers.Count > 0 Then
                Return True ' Printer with the same name is installed
            End If
        End Using
        Return False
    End Function


    ''' <summary>
    ''' Compares the running version with the executable published on the share. When they differ it
    ''' starts the updater from the share, clears the inputs and exits the application. If the
    ''' version cannot be read, it emails support and returns without updating.
    ''' </summary>
    Public Sub CheckForUpdate()
        Dim FSO As IWshRuntimeLibrary.FileSystemObject
        FSO = New FileSystemObject
        Dim ver As String = Nothing
        Try
            ver = FSO.GetFileVersion("\\apps2.site.example\Apps\Install\BYOX_Connect.exe")

        Catch ex As Exception
            Call SendEmail("it.support@site.example", "BYOX_Connect Error: ", "Username: " & UsernameInput.Text & "<br/> Version: " & VersionLabel.Text & "<br />Check For Update Error. <br />" & ex.Message)
            Exit Sub
        End Try
        If My.Application.Info.Version.ToString <> ver Then
            Process.Start("\\apps2.site.example\Apps\Install\files\Updater.exe")
            UsernameInput.Enabled = True
            PasswordInput.Enabled = True

            UsernameInput.Text = Nothing
            PasswordInput.Text = Nothing
            Application.Exit()
        End If

    End Sub

    ''' <summary>
    ''' Collects the Name of every Win32_Printer entry. connectToNetwork checks the result with an
    ''' exact string match.
    ''' </summary>
    Function GetInstalledPrinters() As List(Of String)
        Dim installedPrinters As New List(Of String)

        Dim scope As New ManagementScope("\\.\root\cimv2")
        Dim query As New SelectQuery("SELECT * FROM Win32_Printer")

        Using searcher As New ManagementObjectSearcher(scope, query)
            Dim printers As ManagementObjectCollection = searcher.Get()

            For Each printerObject As ManagementObject In printers
                Dim printerName As String = printerObject("Name").ToString()
                installedPrinters.Add(printerName)
            Next
        End Using

        Return installedPrinters
    End Function

    ''' <summary>
    ''' WriteAllBytes is called with append set to True, so callers must make sure the target is
    ''' absent first or the payload is added to the end of the existing file. The DirectCast throws
    ''' when the resource is not a byte array.
    ''' </summary>
    Public Sub SaveFromResource(filepath As String, file As Object)
        Dim fileByte As Byte()
        fileByte = DirectCast(file, Byte())
        My.Computer.FileSystem.WriteAllBytes(filepath, fileByte, True)

    End Sub

    ''' <summary>
    ''' Copies the given executable into the roaming AppData folder, runs it from there with the
    ''' arguments, waits for it, then deletes the copy. For MSI installs the executable is msiexec,
    ''' so the copy is msiexec and the package path stays in the arguments. If any step throws, the
    ''' rest of the steps are skipped, an email is sent and the copy may remain.
    ''' </summary>
    Private Sub InstallSoftware(installerPath As String, arguments As String)
        Dim tempFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Dim tempInstallerPath As String = IO.Path.Combine(tempFolderPath, IO.Path.GetFileName(installerPath))

        Try
            ' Copy the installer to the application data folder
            IO.File.Copy(installerPath, tempInstallerPath, True)

            ' Run the installer from the copied location
            Dim installStartInfo As New ProcessStartInfo()
            installStartInfo.FileName = tempInstallerPath
            installStartInfo.Arguments = arguments
            Process.Start(installStartInfo).WaitForExit()

            ' Delete the copied installer
            IO.File.Delete(tempInstallerPath)
        Catch ex As Exception
            Call SendEmail("it.support@site.example", "BYOX_Connect Error: ", "Username: " & UsernameInput.Text & "<br/> Version: " & VersionLabel.Text & "<br />Installation Error. <br />" & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Scans the native and WOW6432Node uninstall keys for display names containing either keyword.
    ''' The match is case-sensitive, so "vpn" alone is missed.
    ''' </summary>
    Private Sub CheckForVPN()
        Dim vpnFound As Boolean = False
        Dim vpnList As New List(Of String)

        Dim keywords As String() = {"VPN", "Virtual Private Network"}

        Dim registryPaths As String() = {
        "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall",
        "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall"
    }

        For Each registryPath As String In registryPaths
            Using softwareKey As RegistryKey = Registry.LocalMachine.OpenSubKey(registryPath)
                If softwareKey IsNot Nothing Then
                    For Each subKeyName As String In softwareKey.GetSubKeyNames()
                        Using subKey As RegistryKey = softwareKey.OpenSubKey(subKeyName)
                            Dim displayName As Object = subKey.GetValue("DisplayName")
                            If displayName IsNot Nothing AndAlso TypeOf displayName Is String Then
                                Dim softwareName As String = CType(displayName, String)
                                For Each keyword As String In keywords
                                    ' A name containing both keywords is added twice, and a
                                    ' product listed under both keys is added once per key.
                                    ' UninstallVPN then runs its uninstaller once per entry.
                                    If softwareName.Contains(keyword) Then
                                        vpnFound = True
                                        vpnList.Add(softwareName)
                                    End If
                                Next
                            End If
                        End Using
                    Next
                End If
            End Using
        Next

        If vpnFound Then
            ToolStripStatusLabel1.Text = "VPN Found... Removing"
            UninstallVPN(vpnList)
        End If
    End Sub

    ''' <summary>
    ''' The form is minimised while uninstallers run. Names with no UninstallString value are
    ''' skipped without notice.
    ''' </summary>
    Private Sub UninstallVPN(vpnList As List(Of String))
        Me.WindowState = FormWindowState.Minimized
        For Each vpnName As String In vpnList
            ToolStripStatusLabel1.Text = "Uninstalling VPN: " & vpnName
            Dim uninstallString As String = GetUninstallStringFromRegistry(vpnName)
            If Not String.IsNullOrEmpty(uninstallString) Then
                UninstallSoftwareSilently(uninstallString)
            End If
        Next
        ToolStripStatusLabel1.Text = ""
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub UninstallSoftwareSilently(uninstallString As String)
        Try
            ' Execute the uninstall command in hidden mode
            Dim startInfo As New ProcessStartInfo()
            startInfo.FileName = "cmd.exe"
            ' An installer product's /I switch (install or repair) becomes /X (remove)
            startInfo.Arguments = "/C " & Replace(uninstallString, "/I{", "/X{", Compare:=CompareMethod.Text) & " /quiet"
            startInfo.WindowStyle = ProcessWindowStyle.Hidden
            Process.Start(startInfo).WaitForExit()
        Catch ex As Exception
            Call SendEmail("it.support@site.example", "BYOX_Connect Error: ", "Username: " & UsernameInput.Text & "<br/> Version: " & VersionLabel.Text & "<br />Uninstalling Error. <br />" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the first subkey whose DisplayName equals the given name, ignoring case, and that
    ''' has a string UninstallString value. Returns Nothing when none is found.
    ''' </summary>
    Private Function GetUninstallStringFromRegistry(softwareName As String) As String
        Dim uninstallString As String = Nothing
        For Each uninstallRegistryPath As String In {"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall"}
            Using softwareKey As RegistryKey = Registry.LocalMachine.OpenSubKey(uninstallRegistryPath)
                If softwareKey IsNot Nothing Then
                    For Each subKeyName As String In softwareKey.GetSubKeyNames()
                        Using subKey As RegistryKey = softwareKey.OpenSubKey(subKeyName)
                            Dim displayName As Object = subKey.GetValue("DisplayName")
                            If displayName IsNot Nothing AndAlso TypeOf displayName Is String AndAlso String.Equals(CType(displayName, String), softwareName, StringComparison.OrdinalIgnoreCase) Then
                                Dim uninstallValue As Object = subKey.GetValue("UninstallString")
                                If uninstallValue IsNot Nothing AndAlso TypeOf uninstallValue Is String Then
                                    uninstallString = CType(uninstallValue, String)
                                    ' This Exit For leaves only the subkey loop; the check after
                                    ' the Using block ends the outer loop.
                                    Exit For
                                End If
                            End If
                        End Using
                    Next
                End If
            End Using
            ' The native key is searched first; a name found there is not looked up again under WOW6432Node
            If uninstallString IsNot Nothing Then Exit For
        Next
        Return uninstallString
    End Function


    ''' <summary>
    ''' Sends an HTML, UTF-8 email through the SMTP host on port 25. An SmtpException is swallowed,
    ''' so a failed notification never interrupts the caller, but other exception types still
    ''' propagate.
    ''' </summary>
    Public Sub SendEmail(ByVal emailTo As String, ByVal emailSubject As String, ByVal emailBody As String)
        Dim emailFrom As String = "BYOX_Connect@site.example"
        Dim emailMessage As New MailMessage(emailFrom, emailTo)

        emailMessage.IsBodyHtml = True
        emailMessage.BodyEncoding = Encoding.UTF8
        emailMessage.Subject = emailSubject
        emailMessage.Body = emailBody

        Dim smtpClient As New SmtpClient()
        smtpClient.Host = "smtp.site.example"
        smtpClient.Port = 25

        Try
            smtpClient.Send(emailMessage)
        Catch ex As SmtpException
            ' Handle any SMTP exception here
        End Try
    End Sub

    ''' <summary>
    ''' Reads the WMI Version string and splits it. "10.0.22631" gives parts 10, 0 and 22631, which
    ''' returns True because the build is at least 22000. Integer.Parse throws if the third part is
    ''' not numeric.
    ''' </summary>
    Private Function IsWindows11() As Boolean
        Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
        For Each objOS As ManagementObject In searcher.Get()
            Dim versionString As String = objOS("Version").ToString()
            Dim versionParts As String() = versionString.Split("."c)
            If versionParts.Length >= 3 Then
                Dim buildNumber As Integer = Integer.Parse(versionParts(2))
                If versionParts(0) = "10" AndAlso versionParts(1) = "0" AndAlso buildNumber >= 22000 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ' Wraps a value in double quotes for cmd.exe, doubling any embedded quotes
    Private Function CmdQuote(value As String) As String
        If value Is Nothing Then
            value = ""
        End If
        ' Chr(34) is the double quote. For example, ab"c becomes "ab""c", and an empty or Nothing
        ' value becomes "".
        Return Chr(34) & value.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34)
    End Function

    ' Wraps a value in single quotes for PowerShell, doubling any embedded single quotes
    Private Function PsQuote(value As String) As String
        If value Is Nothing Then
            value = ""
        End If
        Dim escaped As New StringBuilder()
        For Each ch As Char In value
            ' The typographic single quotes U+2018 to U+201B are doubled along with the plain
            ' apostrophe, because PowerShell also treats them as single-quote delimiters.
            If ch = "'"c OrElse ch = ChrW(&H2018) OrElse ch = ChrW(&H2019) OrElse ch = ChrW(&H201A) OrElse ch = ChrW(&H201B) Then
                escaped.Append(ch)
            End If
            escaped.Append(ch)
        Next
        ' For example, O'Neil becomes 'O''Neil', and an empty or Nothing value becomes ''.
        Return "'" & escaped.ToString() & "'"
    End Function
End Class
