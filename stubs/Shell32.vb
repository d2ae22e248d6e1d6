' Stand-in for the Windows shell's COM classes, which this machine lacks: Shell.Application (Shell32), whose
' folders' names RenameNetwork sets, and InternetExplorer.Application (SHDocVw), which OfficeInstaller makes
' and quits unused; there is no browser to close.
Namespace Global.Shell32

    <Runtime.InteropServices.ProgId("Shell.Application")>
    Public Class Shell

        Public Function [NameSpace](dir As Object) As Folder
            Return New Folder(CStr(dir))
        End Function
    End Class

    Public Class Folder

        Public ReadOnly Property Self As FolderItem

        Friend Sub New(path As String)
            Self = New FolderItem(path)
        End Sub
    End Class

    Public Class FolderItem

        ' The names given to folders and drives, kept for as long as the program runs.
        Private Shared ReadOnly names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly path As String

        Friend Sub New(path As String)
            Me.path = path
        End Sub

        Public Property Name As String
            Get
                Return If(names.ContainsKey(path), names(path), path)
            End Get
            Set(value As String)
                names(path) = value
            End Set
        End Property
    End Class
End Namespace

Namespace Global.SHDocVw

    <Runtime.InteropServices.ProgId("InternetExplorer.Application")>
    Public Class InternetExplorer
        Public Sub Quit()
        End Sub
    End Class
End Namespace
