' Builds a menu of groups for one pid and pgid taken from the query string. Each group becomes a
' table row with a link that opens gen02modelg.aspx in the rightw frame. Page_Load has no
' IsPostBack check, so the menu is rebuilt on every request, postbacks included. Btn1 registers a
' startup script that reloads two sibling frames: rightw gets gen02field.aspx?npg=newload, and
' leftw gets genw_fieldg.aspx for the same pid and pgid.
Imports Belneren.Web.Modular
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI.WebControls

Public Class genw_modelg2g
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim wh As String
        Dim groupRows As DataRow()
        ' Single quotes are doubled so that a value stays inside its quoted literal; for example,
        ' ab'c becomes 'ab''c'.
        wh = "pid='" + Replace(Request("pid"), "'", "''") + "' and pgid='" + Replace(Request("pgid"), "'", "''") + "'"
        groupRows = iXmlProvider.SelectRecords("apmodelg", wh, "gid asc")
        For Each groupRow As DataRow In groupRows
            Dim tr As New iTableRow
            Dim td As New iTableCell
            ' The first cell is a zero-width spacer; the second cell holds the icon and link.
            td.Width = Unit.Pixel(0)
            tr.Cells.Add(td)
            td = New iTableCell
            tr.Cells.Add(td)
            td.ID = "approcess_" + groupRow("pid")
            MenuTable.Rows.Add(tr)
            td.VerticalAlign = VerticalAlign.Middle
            td.Text += "<img src='images/s_menu.gif' style='cursor:hand'> "
            ' Each value is URL-encoded as a query parameter here, and the whole URL is
            ' attribute-encoded when it goes into href below.
            Dim linkUrl As String = "gen02modelg.aspx?pid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(groupRow("pid"))) + "&pgid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(groupRow("pgid"))) + "&gid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(groupRow("gid")))
            ' The gid is encoded three ways: URL-encoded in the link, attribute-encoded in the
            ' title and HTML-encoded as the visible text.
            td.Text += "<a href='" + System.Web.HttpUtility.HtmlAttributeEncode(linkUrl) + "' target=rightw title='" + System.Web.HttpUtility.HtmlAttributeEncode(Convert.ToString(groupRow("gid"))) + "'>" + System.Web.HttpUtility.HtmlEncode(Convert.ToString(groupRow("gid"))) + "</a>"
        Next groupRow
    End Sub

    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn1.Click
        Dim script As String
        script = "<script language='javascript'>" + vbCrLf
        script += "parent.frames.rightw.document.location.href='" + "gen02field.aspx?npg=newload" + "';" + vbCrLf
        ' JavaScriptStringEncode escapes quotes and backslashes so that pid or pgid cannot close
        ' the single-quoted script string.
        script += "parent.frames.leftw.document.location.href='" + "genw_fieldg.aspx?pid=" + System.Web.HttpUtility.JavaScriptStringEncode(Request("pid")) + "&pgid=" + System.Web.HttpUtility.JavaScriptStringEncode(Request("pgid")) + "';" + vbCrLf
        script += "</script>" + vbCrLf

        ' The key reloadrole means a second registration of the same key within one request is not
        ' added again.
        Page.RegisterStartupScript("reloadrole", script)

    End Sub

End Class
