' Code-behind for the navigation shell. On first load it runs the session status check and injects
' the shared CSS into the head literal. It also picks the current password list and records in
' session whether the home page is a folder, which the page's inline script reads.
Imports System.Web.UI
Imports Passwordstate

Partial Public Class navshell
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)
            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            ' When any of the three view flags is "true", PasswordListID in session is left as is;
            ' otherwise it is reset to the home-page list.
            If Request.QueryString("ViewPassword") = "true" Or Request.QueryString("ViewPasswordList") = "true" Or Request.QueryString("ViewFolder") = "true" Then

            Else
                Session("PasswordListID") = Session("HP_PasswordListID") 'when page initialy loads, grab the last selected password list from persistant object
            End If

            GetHomePageOptions()
        End If
    End Sub

    Public Sub GetHomePageOptions()
        Dim isFolder As Boolean = False

        Dim passwordListID As Object = Session("HP_PasswordListID")

        If passwordListID = Nothing Or passwordListID = "0" Then
            isFolder = True
        Else
            Dim _dataTable As DataTable
            Dim Row As DataRow

            _dataTable = PasswordList.QueryPasswordLists(New String() {passwordListID.ToString()})

            For Each Row In _dataTable.Rows
                ' Each row overwrites the flag, so the last row's Folder value decides; a table
                ' with no rows leaves it False.
                isFolder = Row("Folder").ToString()
            Next

            _dataTable.Dispose()
        End If

        Session("HomePageIsFolder") = isFolder
    End Sub

End Class
