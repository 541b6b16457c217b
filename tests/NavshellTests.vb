Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports Xunit

' Runs against the site that stubs/start serves.
Public Class NavshellTests
    ''' <summary>
    ''' Root is two folders above the test assembly's folder; Execute and the last test build their
    ''' file paths from it.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../")

    ' A GET as the given Windows user; a status other than 2xx throws a WebException.
    Private Shared Function GetPage(ByVal user As String, ByVal path As String) As String
        ' WebClient keeps no cookies, so each call starts a fresh session and the site reads the
        ' user's saved values again.
        Using client As New WebClient()
            client.Encoding = Encoding.UTF8
            ' Basic credentials carry the user name with a fixed password "x"; only the user part
            ' varies between tests.
            client.Headers.Add("Authorization", "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(user & ":x")))
            Return client.DownloadString("http://127.0.0.1:8080" & path)
        End Using
    End Function

    Private Shared Sub Execute(ByVal sql As String, ParamArray values As Object())
        ' The database file under src/App_Data is opened directly, values bound in order as @p0,
        ' @p1, ..., the same naming Common.Query uses.
        Using connection As New SqliteConnection("Data Source=" & Root & "src/App_Data/App.db")
            connection.Open()
            Dim command As New SqliteCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub ServesThePageWithEverythingItNames()
        Dim page As String = GetPage("CORP\alice", "/navshell.aspx?ViewPassword=true&MenuID=a'b")

        Assert.Contains("<script src=""/App_JScript/jquery-1.9.1.min.js""", page)
        Assert.Contains("<link href=""/Site.css"" rel=""stylesheet""", page)
        Assert.Contains("<form method=""post"" action=""navshell.aspx?ViewPassword=true&amp;MenuID=a&#39;b"" id=""form1"">", page)
        Assert.Contains("/ScriptResource.axd?", page)
        Assert.Contains("var viewPasswordLink = 'true';", page)
        Assert.Contains("var MenuID = ""a\u0027b"";", page)
        Assert.Matches("<div id=""RadSplitter1""[^>]*>\s*<div id=""topLeftPane""[^>]*overflow:auto", page)
        ' Each root-relative src or href is HTML-decoded (so &amp; in ScriptResource.axd URLs
        ' becomes &) and fetched; a non-2xx status fails the test through GetPage's WebException.
        For Each link As Match In Regex.Matches(page, "(?:src|href)=""(/[^""]+)""")
            GetPage("CORP\alice", WebUtility.HtmlDecode(link.Groups(1).Value))
        Next
    End Sub

    <Fact>
    Public Sub RefusesMarkupInTheQuery()
        ' Markup in a query value must fail the request with status 500, the body naming the
        ' request-validation error.
        Dim refused As WebException = Assert.Throws(Of WebException)(Function() GetPage("CORP\alice", "/navshell.aspx?MenuID=<b>"))

        Assert.Equal(HttpStatusCode.InternalServerError, DirectCast(refused.Response, HttpWebResponse).StatusCode)
        Assert.Contains("potentially dangerous Request.QueryString value", New StreamReader(refused.Response.GetResponseStream()).ReadToEnd())
    End Sub

    <Fact>
    Public Sub StartsTheSessionWithTheUsersSavedListAndTab()
        ' INSERT OR REPLACE lets the test rerun on the same database; the values fill UserID, the
        ' home-page list 12 and the tab 3.
        Execute("INSERT OR REPLACE INTO Users VALUES (@p0, @p1, @p2)", "CORP\saved", 12, 3)

        Dim page As String = GetPage("CORP\saved", "/navshell.aspx")
        Assert.Contains("SelectedNavTab = '3';", page)
        Assert.Contains("var HomePageID = ""12"";", page)
        Assert.Contains("var UserID = ""CORP&#191;saved"";", page)

        ' A user with no row gets no saved list, so HomePageID renders empty and HomePageIsFolder
        ' "True".
        page = GetPage("CORP\unsaved", "/navshell.aspx")
        Assert.Contains("var HomePageID = """";", page)
        Assert.Contains("var HomePageIsFolder = ""True"";", page)
    End Sub

    ''' <summary>
    ''' For example, CORP\list2 saves list 2, whose row holds False, so the page must show "False".
    ''' </summary>
    <Theory>
    <InlineData(1, "True")>
    <InlineData(2, "False")>
    <InlineData(99, "False")>
    <InlineData(0, "True")>
    Public Sub HomePageIsFolderFollowsTheSavedList(ByVal listID As Integer, ByVal expected As String)
        ' One statement inserts both list rows, each as PasswordListID then its folder flag.
        Execute("INSERT OR REPLACE INTO PasswordLists VALUES (@p0, @p1), (@p2, @p3)", 1, True, 2, False)
        Execute("INSERT OR REPLACE INTO Users VALUES (@p0, @p1, @p2)", "CORP\list" & listID, listID, 0)

        Assert.Contains("var HomePageIsFolder = """ & expected & """;", GetPage("CORP\list" & listID, "/navshell.aspx"))
    End Sub

    <Fact>
    Public Sub ScriptBlockHoldsEachValueInItsLiteral()
        Assert.Equal(11719, New FileInfo(Root & "src/navshell.aspx.txt").Length)

        ' The ViewFolder value holds a double quote, which must come out as \" inside the
        ' single-quoted literal.
        Dim page As String = GetPage("CORP\alice", "/navshell.aspx?ViewFolder=f""1&ViewPasswordList=l")
        Assert.Contains("var viewFolderLink = 'f\""1';", page)
        Assert.Contains("var viewPasswordListLink = 'l';", page)
        Assert.Contains("$find(""RadSplitter1"");", page)
        Assert.Contains("$find(""topLeftPane"");", page)

        Dim script As String = Path.Combine(Path.GetTempPath(), "navshell.js")
        ' The inline script starting at pageLoad is saved to a temp file; node --check parses it
        ' without running it, and exit code 0 means the inserted values left it valid.
        File.WriteAllText(script, Regex.Match(page, "<script type=""text/javascript"">\s*(function pageLoad\(\)[\s\S]*?)</script>").Groups(1).Value)
        Dim check As Process = Process.Start("node", "--check " & script)
        check.WaitForExit()
        Assert.Equal(0, check.ExitCode)
    End Sub
End Class
