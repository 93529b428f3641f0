' Stand-in for the framework's System.Management (WMI), which Mono does not implement. Only the
' members that the program calls. The instances are the lines of wmi.txt in the folder that
' STUBS_STATE names, one a line: Class|Property=Value|Property=Value. Class and property names
' match case-insensitively, as WMI's do; a property that a line leaves out reads as Nothing, as a
' null value does in WMI.
Imports System.IO

Namespace System.Management

    Public Class ManagementClass
        Private className As String

        Public Sub New(ByVal className As String)
            Me.className = className
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Return New ManagementObjectCollection(className)
        End Function
    End Class

    Public Class ManagementObjectSearcher
        Private query As String

        Public Sub New(ByVal queryString As String)
            query = queryString
        End Sub

        ''' <summary>Runs a query of the form "Select * FROM Class".</summary>
        Public Function [Get]() As ManagementObjectCollection
            Dim words() As String = query.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Return New ManagementObjectCollection(words(Array.FindIndex(words, Function(w) w.Equals("FROM", StringComparison.OrdinalIgnoreCase)) + 1))
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private instances As New List(Of ManagementObject)

        Friend Sub New(ByVal className As String)
            Dim state As String = Environment.GetEnvironmentVariable("STUBS_STATE")
            If state Is Nothing OrElse Not IO.File.Exists(Path.Combine(state, "wmi.txt")) Then Return
            For Each line As String In IO.File.ReadAllLines(Path.Combine(state, "wmi.txt"))
                Dim fields() As String = line.Split("|"c)
                If fields(0).Equals(className, StringComparison.OrdinalIgnoreCase) Then instances.Add(New ManagementObject(fields))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return instances.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Private properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal fields() As String)
            For i = 1 To fields.Length - 1
                Dim eq As Integer = fields(i).IndexOf("="c)
                properties(fields(i).Substring(0, eq)) = fields(i).Substring(eq + 1)
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Dim value As Object = Nothing
                properties.TryGetValue(propertyName, value)
                Return value
            End Get
        End Property
    End Class

End Namespace
