' Stand-in for WMI (System.Management), which Mono does not implement. It serves the one query
' Form1 makes: root\WMI, class MSSmBios_RawSMBiosTables, whose SMBiosData is the raw SMBIOS table,
' read anew on each Get() from the file named by SMBIOS_TABLE, else Linux's own export of it.

Public Class ManagementObjectSearcher
    Private ReadOnly scope As String
    Private ReadOnly query As String

    Public Sub New(ByVal scope As String, ByVal query As String)
        Me.scope = scope
        Me.query = query
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim words() As String = query.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim from As Integer = Array.FindIndex(words, Function(w) w.Equals("FROM", StringComparison.OrdinalIgnoreCase))
        If Not scope.Equals("root\WMI", StringComparison.OrdinalIgnoreCase) Then
            Throw New ManagementException("Invalid namespace " & scope)
        End If
        If from < 0 OrElse from + 1 >= words.Length OrElse Not words(from + 1).Equals("MSSmBios_RawSMBiosTables", StringComparison.OrdinalIgnoreCase) Then
            Throw New ManagementException("Invalid class in query " & query)
        End If

        Dim path As String = Environment.GetEnvironmentVariable("SMBIOS_TABLE")
        If String.IsNullOrEmpty(path) Then path = "/sys/firmware/dmi/tables/DMI"
        Dim table() As Byte
        Try
            table = File.ReadAllBytes(path)
        Catch err As Exception When TypeOf err Is IOException OrElse TypeOf err Is UnauthorizedAccessException
            Throw New ManagementException("Cannot read the SMBIOS table " & path & ": " & err.Message)
        End Try

        Dim instance As New ManagementObject()
        instance.properties("SMBiosData") = If(table.Length = 0, Nothing, table)
        Return New ManagementObjectCollection From {instance}
    End Function
End Class

Public Class ManagementObjectCollection
    Inherits List(Of ManagementObject)
End Class

Public Class ManagementObject
    Friend ReadOnly properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            If Not properties.ContainsKey(propertyName) Then
                Throw New ManagementException("Not found: " & propertyName)
            End If
            Return properties(propertyName)
        End Get
    End Property
End Class

Public Class ManagementException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
