' Builds a two-level menu in MenuTable: one row per apmodelg group for the requested pid and pgid,
' each followed by rows for its apfield fields. Each row links to an editor page in the rightw
' frame, chosen by the group's formtype. Page_Load builds the menu only on first load. On every
' request it sets returnurl from the parent apmodel's codept. The execute button registers a
' script calling top.loadpg with the handler page for that codept and the model name, then
' rebuilds the menu for the postback response.
Imports System.Data.SqlClient
Imports Belneren.Web.DataAccess.iXmlProvider
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI.WebControls
Imports system.io
Imports Belneren.Web.Modular.ModularService


Public Class genw_fieldg
    Inherits System.Web.UI.Page

    Protected WithEvents btnexecute As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents MenuTable As Global.Belneren.Web.UI.WebControls.iTable

    ''' <summary>
    ''' Set on every request from the parent model's codept, after the first-load check in
    ''' Page_Load.
    ''' </summary>
    Public returnurl As String

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的设计器代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            LoadGrid()
        End If
        '查找父节点
        Dim drm As DataRow = SelectSingleRecord("apmodel", Request("pgid"))
        ' With pid "P1", codept "04" gives "genw02.aspx?pid=P1" and any other code gives
        ' "genw01.aspx?pid=P1".
        If drm("codept") = "04" Then '信息海
            returnurl = "genw02.aspx?pid=" & Request("pid")
        Else
            returnurl = "genw01.aspx?pid=" & Request("pid")
        End If
    End Sub

    Private Sub LoadGrid()
        ' Both request values have quotes doubled so they stay inside their string literals.
        Dim Sqlwhere As String = "pid='" & Replace(Request("pid"), "'", "''") & "' and pgid='" & Replace(Request("pgid"), "'", "''") & "'"
        Dim drms As DataRow() = SelectRecords("apmodelg", Sqlwhere, "gid desc")
        Dim drmg As DataRow
        Dim tr As iTableRow
        Dim tc As iTableCell
        Dim titleHref As String


        For Each drmg In drms

            tr = New iTableRow
            tc = New iTableCell
            ' A 10-pixel spacer cell; field rows use two of these, so they sit one level deeper
            ' than their group.
            tc.Width = Unit.Pixel(10)
            tr.Cells.Add(tc)

            tc = New iTableCell
            tr.Cells.Add(tc)
            ' The gid-based ID keeps each group cell distinct from field cells, which use an
            ' apfield_ prefix.
            tc.ID = "apmodelg_" + drmg("gid")
            MenuTable.Rows.Add(tr)

            tc.VerticalAlign = VerticalAlign.Middle
            tc.ColumnSpan = CInt("2")
            tc.Text += "<img src='images/s_menu.gif' style='cursor:hand'> "

            ' titleHref is not reset per group, so a formtype outside these cases keeps the
            ' previous group's link target.
            Select Case drmg("formtype")
                Case "g", "bg", "f", "bf"
                    titleHref = "gen01modelg.aspx"
                Case "tj"
                    titleHref = "gen02modelg.aspx"
            End Select

            ' Key values are URL-encoded in the query string and HTML-encoded where shown as title
            ' and text; the link opens in the rightw frame.
            tc.Text += "<a href='" + titleHref & "?pid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(drmg("pid"))) + "&pgid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(drmg("pgid"))) + "&gid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(drmg("gid"))) + "&parentg=genw_fieldg' target=rightw title=""" + System.Web.HttpUtility.HtmlEncode(Convert.ToString(drmg("gid"))) + """>" + System.Web.HttpUtility.HtmlEncode(Convert.ToString(drmg("gid"))) + "</a>"


            'apfield
            Sqlwhere = "gid='" & drmg("gid") & "'"
            Dim drmfs As DataRow() = SelectRecords("apfield", Sqlwhere, "porder asc")
            Dim drmf As DataRow
            For Each drmf In drmfs
                tr = New iTableRow
                tc = New iTableCell
                tc.Width = Unit.Pixel(10)
                tr.Cells.Add(tc)

                tc = New iTableCell
                tc.Width = Unit.Pixel(10)
                tr.Cells.Add(tc)

                tc = New iTableCell
                tr.Cells.Add(tc)
                tc.ID = "apfield_" + drmf("fid")
                MenuTable.Rows.Add(tr)
                tc.VerticalAlign = VerticalAlign.Middle

                tc.Text += "<img src='images/s_submenu.gif' style='cursor:hand'> "

                '计算链拉href
                titleHref = "genw_fieldff.aspx"
                ' Without a matching formtype, the field link falls back to genw_fieldff.aspx set
                ' just above.
                Select Case drmg("formtype")
                    Case "g", "bg"
                        titleHref = "gen01fieldg.aspx"
                    Case "f", "bf"
                        titleHref = "gen01fieldf.aspx"
                    Case "tj"
                        titleHref = "gen02field.aspx"
                End Select
                tc.Text += "<a href='" + titleHref + "?pid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(drmf("pid"))) + "&pgid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(drmf("pgid"))) + "&gid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(drmf("gid"))) + "&fid=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(drmf("fid"))) + "' target=rightw title=""" + System.Web.HttpUtility.HtmlEncode(Convert.ToString(drmf("fid"))) + """>" + System.Web.HttpUtility.HtmlEncode(Convert.ToString(drmf("fid"))) + "</a>"
            Next
        Next


    End Sub

    Private Sub btnexecute_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnexecute.Click
        Dim returnstr As String

        Dim drmm As DataRow = SelectSingleRecord("apmodel", Request("pgid"))
        ' The handler page comes from GetPgHandle for the model's codept and sits under
        ' ../common/.
        Dim strPage As String = "../common/" & GetPgHandle(drmm("codept"))

        returnstr = "<script language='javascript'>" & vbCrLf
        ' Each argument is JavaScript-string-encoded, so quotes in the path, pgid or name cannot
        ' end the literal early.
        returnstr += "top.loadpg('" & Global.System.Web.HttpUtility.JavaScriptStringEncode(strPage) & "','" & Global.System.Web.HttpUtility.JavaScriptStringEncode(Convert.ToString(Request("pgid"))) & "','" & Global.System.Web.HttpUtility.JavaScriptStringEncode(Convert.ToString(drmm("name"))) & " ');" & vbCrLf
        returnstr += "</script>" & vbCrLf
        Page.RegisterStartupScript("closed", returnstr)


        ' Page_Load builds the menu only on first load, so this postback rebuilds it here for the
        ' response.
        LoadGrid()
    End Sub
End Class
