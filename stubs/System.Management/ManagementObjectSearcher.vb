' Stand-in for the framework's System.Management (WMI, a Windows service; Mono's copy throws
' NotImplementedException on Get). It answers "Select * From Win32_OperatingSystem" with one object
' whose SerialNumber is this machine's own id from /etc/machine-id; any other class has no object.
Imports System.Collections
Imports System.IO

Namespace System.Management

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly queryString As String

        Public Sub New(ByVal queryString As String)
            Me.queryString = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim objects As New ManagementObjectCollection
            Dim words As String() = queryString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If words(words.Length - 1).Equals("Win32_OperatingSystem", StringComparison.OrdinalIgnoreCase) Then
                Dim os As New ManagementObject
                os.Properties("SerialNumber") = File.ReadAllText("/etc/machine-id").Trim()
                objects.Objects.Add(os)
            End If
            Return objects
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Friend ReadOnly Objects As New ArrayList

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Objects.GetEnumerator()
        End Function

    End Class

    Public Class ManagementObject
        Implements IDisposable

        Friend ReadOnly Properties As New Hashtable

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return Properties(propertyName)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
