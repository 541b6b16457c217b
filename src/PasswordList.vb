Namespace Passwordstate
    Public Class PasswordList

        ''' <summary>
        ''' The rows of the password-lists table whose PasswordListID is one of the ids.
        ''' </summary>
        Public Shared Function QueryPasswordLists(ByVal ids As String()) As DataTable
            Dim names(ids.Length - 1) As String
            For i As Integer = 0 To ids.Length - 1
                names(i) = "@p" & i
            Next

            Return Common.Query("SELECT * FROM PasswordLists WHERE PasswordListID IN (" & String.Join(", ", names) & ")", ids)
        End Function

    End Class
End Namespace
