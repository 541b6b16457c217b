Imports System.Configuration
Imports System.Web
Imports Mono.Data.Sqlite

Namespace Passwordstate
    Public Class Common

        ''' <summary>
        ''' A new session starts for the signed-in Windows user (DOMAIN\user), with that user's saved
        ''' home-page list and navigation tab when the user table holds them. A session that has a
        ''' UserID is left as it is.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal path As String)
            Dim context As HttpContext = HttpContext.Current

            If context.Session("UserID") Is Nothing Then
                context.Session("UserID") = context.Request.ServerVariables("LOGON_USER")

                For Each Row As DataRow In Query("SELECT HP_PasswordListID, SelectedNavTab FROM Users WHERE UserID = @p0", New String() {context.Session("UserID")}).Rows
                    context.Session("HP_PasswordListID") = Row("HP_PasswordListID")
                    context.Session("SelectedNavTab") = Row("SelectedNavTab")
                Next
            End If
        End Sub

        Public Shared Function ReturnCSSStyling() As String
            Return "<link href=""/Site.css"" rel=""stylesheet"" type=""text/css"" />"
        End Function

        ''' <summary>
        ''' Runs a query on the site's database, the values bound in order as @p0, @p1, ...
        ''' </summary>
        Friend Shared Function Query(ByVal sql As String, ByVal values As String()) As DataTable
            Dim _dataTable As New DataTable()

            Using connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString)
                Dim command As New SqliteCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Call New SqliteDataAdapter(command).Fill(_dataTable)
            End Using

            Return _dataTable
        End Function

    End Class
End Namespace
