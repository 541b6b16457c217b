' Builds the navigation shell page from a head and a form. The head holds a jQuery script, a
' title, a literal that the code-behind fills with styling, and CSS that gives the page full
' height. The form holds a script manager, an AJAX manager and a horizontal splitter with one
' scrolling pane. The constructor loads the shared string resource and file dependencies once;
' FrameworkInitialize then points the page at that resource, builds the tree and turns on request
' validation. RenderForm1 writes the form's children in order, with a client script in between
' that is spliced from query-string values, session values and the splitter and pane client IDs.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    ''' <summary>
    ''' Fields such as litHead, topLeftPane and RadSplitter1 are assigned here but belong to the
    ''' navshell base class, so Page_Load and this class share the same control instances;
    ''' IRequiresSessionState gives read-write session access, which both rendering and Page_Load
    ''' use.
    ''' </summary>
    Public Class navshell_aspx
        Inherits Global.navshell
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared flag so the resource read and dependency list happen once per application domain
        ''' rather than per request; it is set only after both values are stored.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Resource block that WriteUTF8ResourceString slices by offset and length inside
        ''' RenderForm1.
        ''' </summary>
        Private Shared stringResource As Object
        ''' <summary>
        ''' Dependency set built from the markup file and its code-behind, attached to every
        ''' instance in FrameworkInitialize.
        ''' </summary>
        Private Shared wrappedFileDependencies As Object

        Public Sub New()
            ' Set on every instance before the shared check, because each page object needs its
            ' own path even when the statics are already loaded.
            Me.AppRelativeVirtualPath = "~/navshell.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                ' dependencies(1) declares two elements, indexes 0 and 1.
                Dim dependencies(1) As String
                dependencies(0) = "~/navshell.aspx"
                dependencies(1) = "~/navshell.aspx.vb"
                wrappedFileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
        End Sub

        ''' <summary>
        ''' False means handlers are not wired by method name; the code-behind's Page_Load still
        ''' runs because it uses Handles Me.Load.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildTitleControl() As HtmlTitle
            Return New HtmlTitle()
        End Function

        Private Function BuildLitHead() As System.Web.UI.WebControls.Literal
            Dim headLiteral As New System.Web.UI.WebControls.Literal()
            ' Storing the literal in litHead lets Page_Load write the CSS styling into the head on
            ' first load.
            litHead = headLiteral
            headLiteral.ID = "litHead"
            Return headLiteral
        End Function

        Private Function BuildHeadControl() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim parser As IParserAccessor = head
            ' Child order is render order: jQuery script, title, styling literal, then CSS forcing
            ' html, body and form to full height with no margin or scrollbars, which the
            ' splitter's 100% height relies on.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script src=""/App_JScript/jquery-1.9.1.min.js"" type=""text/javascript""></script>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildTitleControl())
            parser.AddParsedSubObject(BuildLitHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <style type=""text/css"">" & vbCrLf & "    html, body, form " & vbCrLf & "    {" & vbCrLf & vbTab & "    height:100%;" & vbCrLf & vbTab & "    margin:0;" & vbCrLf & vbTab & "    padding:0;" & vbCrLf & vbTab & "    overflow:hidden;" & vbCrLf & "    }" & vbCrLf & "</style>" & vbCrLf))
            Return head
        End Function

        Private Function BuildRadScriptManager1() As RadScriptManager
            Dim scriptManager As New RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            ' Value is in seconds, so a partial postback may run up to one hour before the client
            ' gives up.
            scriptManager.AsyncPostBackTimeout = 3600
            Return scriptManager
        End Function

        Private Function BuildRadAjaxManager1() As RadAjaxManager
            Dim ajaxManager As New RadAjaxManager()
            RadAjaxManager1 = ajaxManager
            ajaxManager.ApplyStyleSheetSkin(Me)
            ajaxManager.ID = "RadAjaxManager1"
            ' Applied through IAttributeAccessor, which takes a string, so the value is "3600"
            ' rather than the integer set on the script manager.
            DirectCast(ajaxManager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            Return ajaxManager
        End Function

        Private Function BuildTopLeftPane() As RadPane
            Dim pane As New RadPane()
            topLeftPane = pane
            pane.ApplyStyleSheetSkin(Me)
            pane.ID = "topLeftPane"
            pane.Width = New Unit(100.0, UnitType.Percentage)
            pane.Height = New Unit(100.0, UnitType.Percentage)
            ' The pane fills the splitter and scrolls in both directions when its content
            ' overflows.
            pane.Scrolling = SplitterPaneScrolling.Both
            Dim parser As IParserAccessor = pane
            ' The pane body holds only an HTML comment; the client script works with the pane's
            ' external content iframe instead.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & "<!-- Navigation Content -->" & vbCrLf & vbTab & vbTab))
            Return pane
        End Function

        Private Function BuildRadSplitter1() As RadSplitter
            Dim splitter As New RadSplitter()
            RadSplitter1 = splitter
            splitter.ApplyStyleSheetSkin(Me)
            splitter.ID = "RadSplitter1"
            splitter.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
            splitter.PanesBorderSize = 0
            splitter.BorderSize = 0
            splitter.Height = New Unit(100.0, UnitType.Percentage)
            splitter.Width = New Unit(100.0, UnitType.Percentage)
            splitter.Orientation = System.Web.UI.WebControls.Orientation.Horizontal
            splitter.Skin = "Metro"
            ' Hides the splitter while it initializes so the panes are not shown before they are
            ' sized.
            splitter.VisibleDuringInit = False
            Dim parser As IParserAccessor = splitter
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
            parser.AddParsedSubObject(BuildTopLeftPane())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Return splitter
        End Function

        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            ' Child order matters to RenderForm1: index 0 is the script manager, 1 the AJAX
            ' manager and 2 the splitter; reordering these calls would put the wrong control
            ' around the inline script.
            parser.AddParsedSubObject(BuildRadScriptManager1())
            parser.AddParsedSubObject(BuildRadAjaxManager1())
            parser.AddParsedSubObject(BuildRadSplitter1())
            ' The form's body output now comes from RenderForm1 instead of the default child
            ' rendering.
            form.SetRenderMethodDelegate(AddressOf RenderForm1)
            Return form
        End Function

        ''' <summary>
        ''' Resource slices are written in contiguous offset and length pairs, for example 0 plus
        ''' 640 ends where the next slice starts at 640, with dynamic values written between them.
        ''' </summary>
        Private Sub RenderForm1(ByVal writer As HtmlTextWriter, ByVal container As System.Web.UI.Control)
            writer.Write(vbCrLf & "        ")
            container.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "        ")
            container.Controls(1).RenderControl(writer)
            ' pageLoad is the function the ASP.NET AJAX client runtime calls after the page loads
            ' and after each partial postback.
            writer.Write(vbCrLf & "    <script type=""text/javascript"">" & vbCrLf & "        function pageLoad() {" & vbCrLf & "            var viewPasswordLink = '")
            ' JavaScriptStringEncode escapes quotes and backslashes so each query-string value
            ' stays inside its quoted JavaScript literal.
            writer.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString("ViewPassword")))
            writer.Write("';" & vbCrLf & "            var viewPasswordListLink = '")
            writer.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString("ViewPasswordList")))
            writer.Write("';" & vbCrLf & "            var viewFolderLink = '")
            writer.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString("ViewFolder")))
            Me.WriteUTF8ResourceString(writer, 0, 640, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString("MenuID")))
            ' In the emitted script, a non-empty MenuID selects tab "0"; otherwise the tab stored
            ' in session is used.
            writer.Write(""";" & vbCrLf & "                    var SelectedNavTab = '';" & vbCrLf & vbCrLf & "                    if (MenuID != '')" & vbCrLf & "                        SelectedNavTab = ""0""" & vbCrLf & "                    else" & vbCrLf & "                        SelectedNavTab = '")
            writer.Write(Session("SelectedNavTab"))
            Me.WriteUTF8ResourceString(writer, 640, 668, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 1308, 356, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 1664, 442, True)
            writer.Write(Session("HP_PasswordListID"))
            writer.Write(""";" & vbCrLf & "            var HomePageIsFolder = """)
            ' A Boolean session value is written through ToString, so the script receives "True"
            ' or "False"; GetHomePageOptions sets it on first load.
            writer.Write(Session("HomePageIsFolder"))
            writer.Write(""";" & vbCrLf & "            var MenuID = """)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString("MenuID")))
            Me.WriteUTF8ResourceString(writer, 2106, 956, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 3062, 644, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 3706, 427, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 4133, 1816, False)
            ' Backslashes in the user ID become ¿ before HTML encoding, so DOMAIN\name is written
            ' as DOMAIN¿name.
            writer.Write(HttpUtility.HtmlEncode(Session("UserID").Replace("\", "¿")))
            Me.WriteUTF8ResourceString(writer, 5949, 681, False)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 6630, 367, True)
            writer.Write(topLeftPane.ClientID)
            Me.WriteUTF8ResourceString(writer, 6997, 273, True)
            writer.Write(topLeftPane.ClientID)
            Me.WriteUTF8ResourceString(writer, 7270, 327, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 7597, 290, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString.ToString()))
            Me.WriteUTF8ResourceString(writer, 7887, 307, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 8194, 312, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString.ToString()))
            Me.WriteUTF8ResourceString(writer, 8506, 316, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 8822, 406, True)
            writer.Write(RadSplitter1.ClientID)
            Me.WriteUTF8ResourceString(writer, 9228, 605, True)
            writer.Write(topLeftPane.ClientID)
            Me.WriteUTF8ResourceString(writer, 9833, 295, True)
            writer.Write(topLeftPane.ClientID)
            Me.WriteUTF8ResourceString(writer, 10128, 390, True)
            writer.Write(topLeftPane.ClientID)
            Me.WriteUTF8ResourceString(writer, 10518, 507, True)
            writer.Write(topLeftPane.ClientID)
            Me.WriteUTF8ResourceString(writer, 11025, 286, True)
            writer.Write(topLeftPane.ClientID)
            Me.WriteUTF8ResourceString(writer, 11311, 408, True)
            writer.Write(topLeftPane.ClientID)
            ' Gets the pane's content iframe and calls refreshPasswordResetNodes in that window,
            ' so the loaded navigation page must define that function.
            writer.Write(""");" & vbCrLf & "            var iframe = topLeftPane.getExtContentElement();" & vbCrLf & "            var contentWindow = iframe.contentWindow;" & vbCrLf & "            contentWindow.refreshPasswordResetNodes(SelectNode);" & vbCrLf & "        }" & vbCrLf & "</script>" & vbCrLf & "    ")
            ' The splitter renders last, after the script, as the form's third child.
            container.Controls(2).RenderControl(writer)
            writer.Write(vbCrLf & vbCrLf & "    ")
        End Sub

        Private Sub BuildControlTree(ByVal pageControl As navshell_aspx)
            ' View state for this page is always encrypted.
            pageControl.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            ' Culture is set before any child control is created.
            InitializeCulture()
            Dim parser As IParserAccessor = pageControl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHeadControl())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Points WriteUTF8ResourceString at the shared resource; offset 0 means the slice
            ' offsets count from its start.
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
            AddWrappedFileDependencies(wrappedFileDependencies)
            ' Makes later reads of the form, query-string and cookie collections go through
            ' request validation.
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return 1913947302
        End Function

        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
