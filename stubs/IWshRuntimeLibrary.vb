' Stand-in for the Windows Script Host object model (IWshRuntimeLibrary), which this machine lacks: the COM
' classes that BYOX Connect makes with New or CreateObject, with the members it calls. A Windows path is read
' the way Mono reads it: backslashes become slashes, so \\server\share\x is the folder /server/share/x, which
' stands for that file server.
Namespace Global.IWshRuntimeLibrary

    <Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function FolderExists(folderSpec As String) As Boolean
            Return IO.Directory.Exists(LocalPath(folderSpec))
        End Function

        ' The version held in the file's version resource; "" where it has none.
        Public Function GetFileVersion(fileName As String) As String
            Return If(FileVersionInfo.GetVersionInfo(LocalPath(fileName)).FileVersion, "")
        End Function

        Private Shared Function LocalPath(windowsPath As String) As String
            Return Text.RegularExpressions.Regex.Replace(windowsPath.Replace("\"c, "/"c), "^//+", "/")
        End Function
    End Class

    <Runtime.InteropServices.ProgId("WScript.Shell")>
    Public Class WshShell

        Public Function ExpandEnvironmentStrings(src As String) As String
            Return Environment.ExpandEnvironmentVariables(src)
        End Function
    End Class

    <Runtime.InteropServices.ProgId("WScript.Network")>
    Public Class WshNetwork

        Public ReadOnly Property ComputerName As String
            Get
                Return Environment.MachineName
            End Get
        End Property
    End Class
End Namespace
