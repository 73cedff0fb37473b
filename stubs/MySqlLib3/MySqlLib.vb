' Stand-in for the vendor's MySqlLib3 library, the client of its query.php server, which can't be
' had here. It runs each query on the stand-in vendor database (MariaDB, see stubs/vendor-db.sql)
' through MySqlConnector. The connection comes from the environment variable MYSQLLIB3_CONNECTION,
' by default the local database that stubs/start-server.sh creates; the URL's host is not used.
Imports MySqlConnector

Namespace MySqlLib3

    Public Class MySqlLib

        Private ReadOnly connectionString As String

        ''' <summary>
        ''' url: the server's query address; every URL reaches the one stand-in database.
        ''' flag: the vendor's own switch; the stand-in has no use for it.
        ''' </summary>
        Public Sub New(ByVal url As String, ByVal flag As Boolean)
            connectionString = Environment.GetEnvironmentVariable("MYSQLLIB3_CONNECTION")
            If String.IsNullOrEmpty(connectionString) Then
                connectionString = "Server=localhost;Database=dphwmig;User ID=dphwmig;Password=dphwmig;SslMode=None"
            End If
        End Sub

        ''' <summary>
        ''' Runs sql as given. A result set with no row throws "encoded string corrupted", the
        ''' library's empty answer; a statement without a result set returns an empty collection.
        ''' </summary>
        Public Function Query(ByVal sql As String) As ResultCollection
            Dim result As New ResultCollection
            Using connection As New MySqlConnection(connectionString)
                connection.Open()
                Using command As New MySqlCommand(sql, connection)
                    Using reader As MySqlDataReader = command.ExecuteReader()
                        If reader.FieldCount = 0 Then
                            Return result
                        End If
                        While reader.Read()
                            Dim row As New ResultCollection.ResultRow
                            For i As Integer = 0 To reader.FieldCount - 1
                                row.Columns(reader.GetName(i)) = If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                            Next
                            result.Row.Add(row)
                        End While
                    End Using
                End Using
            End Using
            If result.Row.Count = 0 Then
                Throw New Exception("encoded string corrupted")
            End If
            Return result
        End Function

        Public Class ResultCollection

            Public ReadOnly Row As New List(Of ResultRow)

            Public Class ResultRow

                Public ReadOnly Columns As New Dictionary(Of String, Object)

                Public Function Column(ByVal name As String) As Object
                    Return Columns(name)
                End Function

            End Class

        End Class

    End Class

End Namespace
