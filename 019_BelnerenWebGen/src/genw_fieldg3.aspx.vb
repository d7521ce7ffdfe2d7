Imports System.Web.UI.WebControls
Imports Belneren.Web.Functions
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Belneren.Web.UI.WebControls

Public Class genw_fieldg3
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Built on every load from the pid query value, so it is set on postbacks as well as on the
    ''' first request.
    ''' </summary>
    Public returnurl As String
    ''' <summary>
    ''' Set in Page_Load from the apmodel record for pgid; the click handlers read it later in the
    ''' same request, because Load runs before the postback events.
    ''' </summary>
    Public _codept As String
#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '将所有用户代码放入下列函数中以初始化页面
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' The menu is built only on the first request; on postbacks the handlers that need the menu
    ''' call loadgrid themselves.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            Call loadgrid()
        End If
        Dim rec As DataRow
        rec = iXmlProvider.SelectSingleRecord("apmodel", Request("pgid"))
        _codept = rec("codept")
        returnurl = "genw03.aspx?pid=" & Request("pid")
    End Sub


    ''' <summary>
    ''' Builds a two-level menu in MenuTable. Each apmodelg group matching both pid and pgid gets
    ''' one row, in descending gid order. Under it come one row per apfield record with that gid, in
    ''' ascending porder. Each link opens its editor in the frame named rightw.
    ''' </summary>
    Private Sub loadgrid()
        Dim recg As DataRow
        Dim orecgs() As DataRow
        Dim sql As String
        Dim tframeTarget As String
        Dim trow As iTableRow
        Dim tcell As iTableCell
        Dim rec As DataRow
        Dim orecs() As DataRow
        Dim formtype As Object

        '=============子目录========================
        sql = "pid='" & Replace(Request("pid"), "'", "''") & "' and pgid='" & Replace(Request("pgid"), "'", "''") & "'"
        orecgs = iXmlProvider.SelectRecords("apmodelg", sql, "gid desc")
        For Each recg In orecgs
            '=============type=g or bg==========================================
            trow = New iTableRow
            ' Group rows have one 10-pixel spacer, and their text cell spans two columns. Field
            ' rows have two spacers, so field names line up one level further in.
            tcell = New iTableCell
            tcell.Width = Unit.Pixel(10)
            trow.Cells.Add(tcell)
            tcell = New iTableCell
            trow.Cells.Add(tcell)
            ' The cell ID is the table name plus the key, so each gid gives its own ID.
            tcell.ID = "apmodelg_" + recg("gid")
            Me.MenuTable.Rows.Add(trow)

            tcell.VerticalAlign = VerticalAlign.Middle
            tcell.ColumnSpan = "2"
            tcell.Text += "<img src='images/s_menu.gif' style='cursor:hand'> "
            formtype = recg("formtype")
            ' Group links open gen01modelg.aspx only for formtype g, bg, f or bf.
            If formtype = "g" Or formtype = "bg" Or formtype = "f" Or formtype = "bf" Then
                tframeTarget = "gen01modelg.aspx"
            End If
            tcell.Text += "<a href='" & tframeTarget & "?pid=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(recg("pid"))) & "&pgid=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(recg("pgid"))) & "&gid=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(recg("gid"))) & "&parentg=genw_fieldg' target=rightw title=""" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(recg("gid"))) & """>" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(recg("gid"))) & "</a>"
            '=============field==========================================
            sql = "gid='" & recg("gid") & "'"
            orecs = iXmlProvider.SelectRecords("apfield", sql, "porder asc")
            For Each rec In orecs
                trow = New iTableRow
                tcell = New iTableCell
                tcell.Width = Unit.Pixel(10)
                trow.Cells.Add(tcell)
                tcell = New iTableCell
                tcell.Width = Unit.Pixel(10)
                trow.Cells.Add(tcell)
                tcell = New iTableCell
                trow.Cells.Add(tcell)
                tcell.ID = "apfield_" + rec("fid")
                Me.MenuTable.Rows.Add(trow)

                tcell.VerticalAlign = VerticalAlign.Middle
                tcell.Text += "<img src='images/s_submenu.gif' style='cursor:hand'> "
                ' genw_fieldff.aspx is kept only when formtype matches none of the branches below.
                ' For example, bf gives gen01fieldf.aspx and bg gives gen01fieldg.aspx.
                tframeTarget = "genw_fieldff.aspx"

                formtype = recg("formtype")
                If formtype = "g" Or formtype = "bg" Then
                    tframeTarget = "gen01fieldg.aspx"
                ElseIf formtype = "f" Or formtype = "bf" Then
                    tframeTarget = "gen01fieldf.aspx"
                End If

                ' Values in the query string are URL-encoded, and the fid shown as title and link
                ' text is HTML-encoded.
                tcell.Text += "<a href='" & tframeTarget & "?pid=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(rec("pid"))) & "&pgid=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(rec("pgid"))) & "&gid=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(rec("gid"))) & "&fid=" & System.Web.HttpUtility.UrlEncode(Convert.ToString(rec("fid"))) & "' target=rightw title=""" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(rec("fid"))) & """>" & System.Web.HttpUtility.HtmlEncode(Convert.ToString(rec("fid"))) & "</a>"
            Next
        Next
    End Sub


    Private Sub Imagebutton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Imagebutton1.Click
        '重新生成程序。
        Call GeneratePag()
        ' Runs after generation because Page_Load does not rebuild the menu on postback.
        Call loadgrid()
    End Sub


    ''' <summary>
    ''' Generates the page code for pgid after checking that pid resolves inside the parent folder.
    ''' If the target .aspx already exists, it shows the confirmation block instead.
    ''' </summary>
    Private Sub GeneratePag()
        '重新生成程序。
        Dim rec As DataRow
        Dim recs() As DataRow
        Dim idgid As String
        Dim ioGenerateCode As New GenerateCode
        Dim mesg As String
        Dim clientScriptStr As String ''客户脚本

        If Not IsUnderFolder(Server.MapPath("..\"), Request("pid")) Then
            Exit Sub
        End If

        Dim clause As String = "pgid='" & Replace(Request("pgid"), "'", "''") & "'"
        recs = iXmlProvider.SelectRecords("apmodelg", clause, "gid asc")
        ' The loop keeps only the last gid in ascending string order, which is the largest. That
        ' gid names the file tested below.
        For Each rec In recs
            idgid = rec("gid")
        Next

        '=====如果文件已经存在会出现提示=========================
        If System.IO.File.Exists(Server.MapPath("..\") & Request("pid") + "\" + idgid + ".aspx") Then
            clientScriptStr = "<script language=javascript> " + vbCrLf
            clientScriptStr += "iscoverDiv.style.display='block';" + vbCrLf
            clientScriptStr += "</script>" + vbCrLf
            ' Turns on the iscoverDiv element when the page loads in the browser, then stops
            ' without generating.
            Page.RegisterStartupScript("Showtable", clientScriptStr)
            Exit Sub
        End If

        ioGenerateCode.ServerMapPath = Server.MapPath("..\")
        mesg = ioGenerateCode.GeneratePage(Request("pid"), Request("pgid"), _codept, Belneren.Web.Business.Business.Userid)
        GeneratePageLabel.Text = mesg
    End Sub

    ''' <summary>
    ''' Runs the same generation as GeneratePag but skips the file-exists check, so it runs even
    ''' when the target file is already there.
    ''' </summary>
    Private Sub btnrun_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnrun.Click
        Dim ioGenerateCode As GenerateCode
        Dim mesg As String
        If Not IsUnderFolder(Server.MapPath("..\"), Request("pid")) Then
            Exit Sub
        End If
        ioGenerateCode = New GenerateCode
        ioGenerateCode.ServerMapPath = Server.MapPath("..\")
        mesg = ioGenerateCode.GeneratePage(Request("pid"), Request("pgid"), _codept, Belneren.Web.Business.Business.Userid)
        GeneratePageLabel.Text = mesg
    End Sub

    ''' <summary>
    ''' Returns True when folder, resolved against basePath, lies at or below basePath. Any
    ''' exception from path resolution returns False.
    ''' </summary>
    Private Function IsUnderFolder(ByVal basePath As String, ByVal folder As String) As Boolean
        Try
            Dim sep As String = System.IO.Path.DirectorySeparatorChar.ToString()
            Dim baseFull As String = System.IO.Path.GetFullPath(basePath)
            ' Both paths end with a separator so that the prefix test matches whole folder names.
            ' For example, base C:\site\ does not accept C:\site2\.
            If Not baseFull.EndsWith(sep) Then baseFull += sep
            ' Appending "" turns a Nothing folder into an empty string. The target then equals the
            ' base, which passes the test. A folder like ..\x resolves outside the base and fails.
            Dim target As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseFull, folder & ""))
            If Not target.EndsWith(sep) Then target += sep
            ' The comparison ignores case and covers only the length of the base path.
            Return target.Length >= baseFull.Length AndAlso String.Compare(target, 0, baseFull, 0, baseFull.Length, True) = 0
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
