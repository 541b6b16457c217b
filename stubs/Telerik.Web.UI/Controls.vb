' Stand-in for Telerik UI for ASP.NET AJAX, which no registry here serves: only the members that
' navshell.aspx calls. The controls render plain markup and send no Telerik client script, so
' what only that script would use is kept as a plain property.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Enum SplitterPaneScrolling
    Both = 1
End Enum

' MS AJAX's own ScriptManager does the work.
Public Class RadScriptManager
    Inherits ScriptManager
End Class

' WebControl keeps what is set through IAttributeAccessor in Attributes.
Public Class RadAjaxManager
    Inherits WebControl
End Class

Public Class RadSplitter
    Inherits WebControl

    Public Property PanesBorderSize As Integer
    Public Property BorderSize As Integer
    Public Property Orientation As Orientation
    Public Property Skin As String
    Public Property VisibleDuringInit As Boolean

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddStyleAttribute(HtmlTextWriterStyle.BorderWidth, BorderSize & "px")
        MyBase.AddAttributesToRender(writer)
    End Sub
End Class

' A pane renders inside its splitter, with the splitter's PanesBorderSize.
Public Class RadPane
    Inherits WebControl

    Public Property Scrolling As SplitterPaneScrolling

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddStyleAttribute(HtmlTextWriterStyle.BorderWidth, DirectCast(Parent, RadSplitter).PanesBorderSize & "px")
        If Scrolling = SplitterPaneScrolling.Both Then writer.AddStyleAttribute(HtmlTextWriterStyle.Overflow, "auto")
        MyBase.AddAttributesToRender(writer)
    End Sub
End Class
