' Loads MySqlLib3 from bytes in the embedded resources when the runtime cannot find it, by
' handling AssemblyResolve on the current AppDomain.
Namespace My

    Partial Friend Class MyApplication

        Private WithEvents Domaene As System.AppDomain = System.AppDomain.CurrentDomain

        Private Function Domaene_AssemblyResolve(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly Handles Domaene.AssemblyResolve
            ' Any requested name containing MySqlLib3 matches, and returning Nothing for other
            ' names leaves them unresolved.
            If args.Name.Contains("MySqlLib3") Then
                Return System.Reflection.Assembly.Load(My.Resources.MySqlLib3)
            End If
            Return Nothing
        End Function

    End Class
End Namespace
