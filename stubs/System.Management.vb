' Stand-in for WMI (System.Management, and the winmgmts: monikers of GetObject), which Mono lacks here. It
' answers the queries BYOX Connect sends from the folder WMI in the working folder, which stands for the
' machine's WMI repository: each namespace is a folder below it (root\cimv2 is WMI/root/cimv2) and each class
' a file named after it, one instance a line, its properties as Name=Value pairs separated by tabs.
Imports System.Text.RegularExpressions

Namespace Global.System.Management

    Public Class ManagementScope

        Friend ReadOnly Path As String

        Public Sub New(path As String)
            Me.Path = path
        End Sub
    End Class

    Public Class SelectQuery

        Friend ReadOnly QueryString As String

        Public Sub New(queryString As String)
            Me.QueryString = queryString
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly scope As String
        Private ReadOnly query As String

        Public Sub New(queryString As String)
            Me.New("root\cimv2", queryString)
        End Sub

        Public Sub New(scope As ManagementScope, query As SelectQuery)
            Me.New(scope.Path, query.QueryString)
        End Sub

        Public Sub New(scope As String, queryString As String)
            Me.scope = scope
            Me.query = queryString
        End Sub

        ' SELECT * FROM class, with WHERE property = 'value' compared as WQL does, regardless of case.
        Public Function [Get]() As ManagementObjectCollection
            ' Only SELECT * FROM a class, with at most one WHERE equality, is parsed here, and any
            ' other query throws ArgumentException; System.Management accepts full WQL and reports
            ' a bad query with ManagementException.
            Dim parts = Regex.Match(query, "^\s*SELECT\s+\*\s+FROM\s+(\w+)(\s+WHERE\s+(\w+)\s*=\s*'((\\.|[^'\\])*)')?\s*$", RegexOptions.IgnoreCase)
            If Not parts.Success Then
                Throw New ArgumentException("Invalid query: " & query)
            End If
            Dim value = Regex.Replace(parts.Groups(4).Value, "\\(.)", "$1")
            Dim found = ManagementObject.Load(IO.Path.Combine(Repository(scope), parts.Groups(1).Value)).Where(
                Function(item) Not parts.Groups(2).Success OrElse String.Equals(CStr(item(parts.Groups(3).Value)), value, StringComparison.OrdinalIgnoreCase))
            Return New ManagementObjectCollection(found.ToList())
        End Function

        ' The folder of a namespace given as root\SecurityCenter2, \\.\root\cimv2 or a winmgmts: moniker.
        Private Shared Function Repository(path As String) As String
            Dim name = Regex.Replace(path.Replace("/"c, "\"c), "^(winmgmts:(\{[^}]*\}!?)?)?(\\\\[^\\]*\\?)?", "", RegexOptions.IgnoreCase)
            Return IO.Path.Combine("WMI", If(name = "", "root\cimv2", name).ToLowerInvariant().Replace("\"c, "/"c))
        End Function

        ''' <summary>
        ''' Empty in this stub, whereas the library's searcher releases its COM resources on
        ''' Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Inherits ObjectModel.ReadOnlyCollection(Of ManagementObject)

        Friend Sub New(items As IList(Of ManagementObject))
            MyBase.New(items)
        End Sub
    End Class

    Public Class PropertyData

        Public ReadOnly Property Value As Object

        Friend Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Class ManagementObject

        Private ReadOnly file As String
        Private ReadOnly values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Private Sub New(file As String)
            Me.file = file
        End Sub

        Friend Shared Function Load(file As String) As List(Of ManagementObject)
            Dim items As New List(Of ManagementObject)
            If IO.File.Exists(file) Then
                For Each line In IO.File.ReadAllLines(file).Where(Function(text) text <> "")
                    Dim item As New ManagementObject(file)
                    For Each pair In line.Split(ControlChars.Tab).Select(Function(text) text.Split({"="c}, 2))
                        item.values(pair(0)) = pair(1)
                    Next
                    items.Add(item)
                Next
            End If
            Return items
        End Function

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                ' A property missing from the file's line throws KeyNotFoundException in this
                ' stub, unlike System.Management, which throws ManagementException, and every
                ' value comes back as a string rather than the typed value WMI gives.
                Return values(propertyName)
            End Get
        End Property

        Public ReadOnly Property Properties(propertyName As String) As PropertyData
            Get
                Return New PropertyData(values(propertyName))
            End Get
        End Property

        ' Win32_Printer's SetDefaultPrinter: this printer becomes the default, and the others no longer are.
        Public Function InvokeMethod(methodName As String, args As Object()) As Object
            If methodName <> "SetDefaultPrinter" Then
                Throw New NotSupportedException(methodName)
            End If
            Dim printers = Load(file)
            For Each printer In printers
                printer.values("Default") = (CStr(printer("Name")) = CStr(Me("Name"))).ToString()
            Next
            IO.File.WriteAllLines(file, printers.Select(Function(printer) String.Join(ControlChars.Tab, printer.values.Select(Function(pair) pair.Key & "=" & pair.Value))))
            ' Returns 0 whatever happens, where WMI hands back the method's own result.
            Return 0
        End Function

        ' The properties that LogExport reads late-bound, as WMI's scripting objects hand them out.
        Public ReadOnly Property Manufacturer As Object
            Get
                Return Me("Manufacturer")
            End Get
        End Property

        Public ReadOnly Property Model As Object
            Get
                Return Me("Model")
            End Get
        End Property

        Public ReadOnly Property SerialNumber As Object
            Get
                Return Me("SerialNumber")
            End Get
        End Property

        Public ReadOnly Property Name As Object
            Get
                Return Me("Name")
            End Get
        End Property

        Public ReadOnly Property Capacity As Object
            Get
                Return Me("Capacity")
            End Get
        End Property

        Public ReadOnly Property IPEnabled As Object
            Get
                Return Me("IPEnabled")
            End Get
        End Property

        Public ReadOnly Property IPAddress As String()
            Get
                Return CStr(Me("IPAddress")).Split(","c)
            End Get
        End Property

        Public ReadOnly Property MACAddress As Object
            Get
                Return Me("MACAddress")
            End Get
        End Property
    End Class
End Namespace

' The winmgmts: monikers of GetObject, found by Form1 before Microsoft.VisualBasic's GetObject.
Public Module WmiMoniker

    Public Function GetObject(pathName As String) As SWbemServices
        Return New SWbemServices(pathName)
    End Function
End Module

Public Class SWbemServices

    Private ReadOnly path As String

    Friend Sub New(path As String)
        Me.path = path
    End Sub

    Public Function InstancesOf(className As String) As Management.ManagementObjectCollection
        Return ExecQuery("SELECT * FROM " & className)
    End Function

    Public Function ExecQuery(query As String) As Management.ManagementObjectCollection
        Return New Management.ManagementObjectSearcher(path, query).Get()
    End Function
End Class
