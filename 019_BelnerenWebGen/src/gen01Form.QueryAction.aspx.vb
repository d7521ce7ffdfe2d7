' Fills the generator page's grids of field settings for the module type held in codept.
' QueryAction works in three steps keyed by that code: it reads gids for pgid into g_gid, f_gid,
' bg_gid, bf_gid, batch_gid or report_gid, then labels the column headers of every view through
' setGridViewAttributes, and then loads and registers scripts only for the views that belong to
' that type, toggling some columns on the way. The Query click handlers each reload a single view
' with the same view, panel and key pairing that QueryAction uses, and the two All handlers chain
' two of them. NewFormQuery_Click copies one apmodelg record's settings into the new_ fields
' before loading NewFormView. The System.Text and Belneren.Web.UI imports are compiled in only
' when the Config constant is not "Old30".
Imports System.Data
Imports System.Web.UI
Imports Belneren.Web.Utility
#If Config <> "Old30" Then
Imports System.Text
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
#End If

Partial Public Class gen01Form
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Needs pgid and codept set before it runs, since pgid keys every lookup and codept picks both
    ''' which lookups run and which views load. The two Select blocks must stay in step: a code
    ''' added to one but not the other gets its gid from one branch and its views from an unrelated
    ''' one.
    ''' </summary>
    Private Sub QueryAction()
        ' Codes are compared as exact strings, so a value of "1" does not match "01" and falls to
        ' the Case Else branch of both Select blocks, reading report_gid and loading the report
        ' views.
        Select Case codept.iValue
            Case "01", "14", "21" '新发票格式对应、自动分区、邮件地址对应控制
                ' Each lookup has its own Try. A failed lookup is passed on to the caller, so no
                ' view is loaded with a stale gid.
                Try
                    g_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "g")
                Catch ex As Exception
                    ' A bare Throw keeps the original stack trace. When it fires here, the f
                    ' lookup below never runs, so f_gid keeps its earlier value, and none of the
                    ' views are reloaded.
                    Throw
                End Try
                Try
                    f_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "f")
                Catch ex As Exception
                    Throw
                End Try
            Case "19" '固定列分类
                ' Unlike types 01, 14 and 21, a failed lookup here is swallowed, so g_gid keeps
                ' whatever value it held before and the method still goes on to load
                ' MasterGridView.
                Try
                    g_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "g")
                Catch ex As Exception
                End Try
            Case "09", "11" '网站，电子表单
                ' Types 09 and 11 fetch all four gids, matching the four master and detail views
                ' the second Select loads for them; the first lookup that throws stops the lookups
                ' after it.
                Try
                    g_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "g")
                Catch ex As Exception
                    Throw
                End Try
                Try
                    f_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "f")
                Catch ex As Exception
                    Throw
                End Try
                Try
                    bg_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "bg")
                Catch ex As Exception
                    Throw
                End Try
                Try
                    bf_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "bf")
                Catch ex As Exception
                    Throw
                End Try

            Case "17", "20" '集团上传，员工账号开通
                ' Types 17 and 20 fetch no bf gid, matching the three views loaded for them below.
                ' Each failure is ignored on its own, so one bad lookup still lets the next one
                ' run and leaves only that gid at its old value.
                Try
                    g_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "g")
                Catch ex As Exception
                End Try
                Try
                    f_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "f")
                Catch ex As Exception
                End Try
                Try
                    bg_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "bg")
                Catch ex As Exception
                End Try
            Case "12" '多个主题，主表的多个表单,多层级目录的处理
                ' Type 12 fetches the same four gids as 09 and 11 but tolerates each failure
                ' separately, keeping the old value of whichever gid could not be read.
                Try
                    g_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "g")
                Catch ex As Exception
                End Try
                Try
                    f_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "f")
                Catch ex As Exception
                End Try
                Try
                    bg_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "bg")
                Catch ex As Exception
                End Try
                Try
                    bf_gid.iValue = DataAccess.ModularService.GetGid(pgid.iValue, "bf")
                Catch ex As Exception
                End Try
            Case "03"
                Try
                    ' Type "03" reads the gid straight from the apmodelg record keyed by pgid
                    ' instead of going through GetGid. A missing record makes the lookup throw,
                    ' and the error is passed on.
                    batch_gid.iValue = DataAccess.iXmlProvider.SelectSingleRecord("apmodelg", pgid.iValue)("gid")
                Catch ex As Exception
                    Throw
                End Try
            Case Else
                Try
                    ' Every type not listed above takes the same record lookup, but stores the
                    ' result in report_gid. Types 02, 06, 07, 10, 13, 16 and 18 have no group keyed
                    ' by pgid, so a missing record clears the gid instead of keeping an old one.
                    report_gid.iValue = DataAccess.iXmlProvider.SelectSingleRecord("apmodelg", pgid.iValue)("gid")
                Catch ex As Exception
                    report_gid.iValue = ""
                End Try

        End Select
        ' Headers are set on every view of the page, including views this type never loads, and
        ' before any view is loaded; a column index missing from a view makes this call throw, and
        ' then nothing below runs.
        setGridViewAttributes()
        ' Each branch loads the views whose gids the first Select fetched for the same codes. Code
        ' 04 has no branch above, so it goes through the Case Else lookup into report_gid and then
        ' loads TjReportView here.
        Select Case codept.iValue
            Case "14", "01", "21" '新发票格式对应
                ' The view, panel and key triples here match the ones used by the Query click
                ' handlers, so a later click reloads a view the same way this method first loaded
                ' it.
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                '使之无效
                MasterGridView.Columns(3).Visible = False
                ' Column 3 hidden, 8 and 11 shown, 10 hidden; type 19 sets the exact opposite.
                ' Types 09, 11, 17 and 20 also set all four, while 12 sets none, so the last
                ' branch that sets them decides their visibility.
                MasterGridView.Columns(8).Visible = True
                MasterGridView.Columns(11).Visible = True
                MasterGridView.Columns(10).Visible = False
                MasterGridView.RegisterScript()
            Case "19"
                ' Only type 19 rebinds column 2 to fnameg, and no branch sets it back. The change
                ' comes before ReturnGridView loads the grid, and the cast throws
                ' InvalidCastException if column 2 is not an iBoundField.
                CType(MasterGridView.Columns(2), iBoundField).DataField = "fnameg"
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                '使之无效
                MasterGridView.Columns(3).Visible = True
                MasterGridView.Columns(8).Visible = False
                MasterGridView.Columns(11).Visible = False
                MasterGridView.Columns(10).Visible = True
                MasterGridView.RegisterScript()
            Case "11", "09" '网站，电子网站
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                ReturnGridView(DetailGridView, UpdatePanel3, "bg")
                ReturnGridView(DetailFormView, UpdatePanel4, "bf")
                '使之无效
                MasterGridView.Columns(3).Visible = False
                MasterGridView.Columns(8).Visible = True
                MasterGridView.Columns(11).Visible = True
                MasterGridView.Columns(10).Visible = False
                ' For 09 and 11 the detail grid hides columns 3 and 9 and shows 8; types 17 and 20
                ' do the reverse on those three and also hide column 6, which this branch leaves
                ' as it was.
                DetailGridView.Columns(3).Visible = False
                DetailGridView.Columns(8).Visible = True
                DetailGridView.Columns(9).Visible = False
                MasterGridView.RegisterScript()
                MasterFormView.RegisterScript()
                DetailGridView.RegisterScript()
                DetailFormView.RegisterScript()
            Case "17", "20" '集团上传，员工账号开通
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                ReturnGridView(DetailGridView, UpdatePanel3, "bg")
                '使之无效
                MasterGridView.Columns(3).Visible = False
                MasterGridView.Columns(8).Visible = True
                MasterGridView.Columns(11).Visible = True
                MasterGridView.Columns(10).Visible = False
                DetailGridView.Columns(3).Visible = True
                DetailGridView.Columns(6).Visible = False
                DetailGridView.Columns(8).Visible = False
                DetailGridView.Columns(9).Visible = True '金额格式定义
                MasterGridView.RegisterScript()
                MasterFormView.RegisterScript()
                DetailGridView.RegisterScript()
            Case "04" '各行业汇总式报表
                ' TjReportView is the one view loaded with an empty key; TjReportQuery_Click uses
                ' the same empty key.
                ReturnGridView(TjReportView, UpdatePanel19, "")
                TjReportView.RegisterScript()
            Case "12"
                ' Type 12 loads the same four views as 09 and 11 but changes no column visibility,
                ' so those columns keep whatever visibility they already had.
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                ReturnGridView(DetailGridView, UpdatePanel3, "bg")
                ReturnGridView(DetailFormView, UpdatePanel4, "bf")
                MasterGridView.RegisterScript()
                MasterFormView.RegisterScript()
                DetailGridView.RegisterScript()
                DetailFormView.RegisterScript()
            Case "03"
                ' Type 03 uses the batch pair, the only branch that follows the batch_gid lookup
                ' in the first Select.
                ReturnGridView(BatchQueryView, UpdatePanel16, "bq")
                ReturnGridView(BatchContentView, UpdatePanel18, "bc")
                BatchQueryView.RegisterScript()
                BatchContentView.RegisterScript()
            Case Else
                ' Every code not listed, including an empty codept, loads the report query and
                ' content views; these are the same codes that stored report_gid in the first
                ' Select.
                ReturnGridView(ReportQueryView, UpdatePanel6, "rq")
                ReturnGridView(ReportContentView, UpdatePanel7, "rc")
                ReportQueryView.RegisterScript()
                ReportContentView.RegisterScript()

        End Select
    End Sub

    ''' <summary>
    ''' Sets a #666666 bordercolor attribute and iMessage header texts on every view. Column 0 never
    ''' gets a header, and some indices are skipped: 10 on MasterGridView, 9 on DetailGridView and 8
    ''' on NewFormView. Each index used must exist in that view's Columns, or the lookup throws.
    ''' </summary>
    Private Sub setGridViewAttributes()
        MasterGridView.Attributes("bordercolor") = "#666666"
        MasterGridView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        MasterGridView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        MasterGridView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        MasterGridView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        MasterGridView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_porder")
        MasterGridView.Columns(6).HeaderText = iMessage.GetString("btn_Query")
        MasterGridView.Columns(7).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
        MasterGridView.Columns(8).HeaderText = iMessage.GetString("gen01fieldg_ishplink")
        MasterGridView.Columns(9).HeaderText = iMessage.GetString("btn_Export")
        MasterGridView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_extbname")
        MasterGridView.Columns(12).HeaderText = iMessage.GetString("gen01fieldg_isorder")

        MasterFormView.Attributes("bordercolor") = "#666666"
        MasterFormView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        MasterFormView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        MasterFormView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        MasterFormView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        ' Substring(2) drops the first two characters of the message, so a 7-character text keeps
        ' its last 5, and a 2-character text becomes empty; a shorter message makes Substring
        ' throw ArgumentOutOfRangeException. DetailFormView uses the same two keys in full.
        MasterFormView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_porder").Substring(2)
        MasterFormView.Columns(6).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay").Substring(2)
        MasterFormView.Columns(7).HeaderText = iMessage.GetString("readonlyadd")
        MasterFormView.Columns(8).HeaderText = iMessage.GetString("readonlyedit")
        MasterFormView.Columns(9).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")

        DetailGridView.Attributes("bordercolor") = "#666666"
        DetailGridView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        DetailGridView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        DetailGridView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        DetailGridView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        DetailGridView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_porder")
        DetailGridView.Columns(6).HeaderText = iMessage.GetString("btn_Query")
        DetailGridView.Columns(7).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
        DetailGridView.Columns(8).HeaderText = iMessage.GetString("gen01fieldg_ishplink")
        DetailGridView.Columns(10).HeaderText = iMessage.GetString("gen01fieldg_extbname")
        DetailGridView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_isorder")

        DetailFormView.Attributes("bordercolor") = "#666666"
        DetailFormView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        DetailFormView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        DetailFormView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        DetailFormView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        DetailFormView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_porder")
        DetailFormView.Columns(6).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
        DetailFormView.Columns(7).HeaderText = iMessage.GetString("readonlyadd")
        DetailFormView.Columns(8).HeaderText = iMessage.GetString("readonlyedit")
        DetailFormView.Columns(9).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")

        ' ReportQueryView alone carries the codedf header in column 4, so its fieldtype and porder
        ' headers sit one column further right than on BatchQueryView.
        ReportQueryView.Attributes("bordercolor") = "#666666"
        ReportQueryView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        ReportQueryView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        ReportQueryView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        ReportQueryView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_codedf")
        ReportQueryView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        ReportQueryView.Columns(6).HeaderText = iMessage.GetString("gen01fieldg_porder")
        ReportQueryView.Columns(7).HeaderText = iMessage.GetString("btn_Query")
        ReportQueryView.Columns(8).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")

        ReportContentView.Attributes("bordercolor") = "#666666"
        ReportContentView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        ReportContentView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        ReportContentView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        ReportContentView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")

        BatchQueryView.Attributes("bordercolor") = "#666666"
        BatchQueryView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        BatchQueryView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        BatchQueryView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        BatchQueryView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        BatchQueryView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_porder")
        BatchQueryView.Columns(6).HeaderText = iMessage.GetString("btn_Query")
        BatchQueryView.Columns(7).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
        BatchQueryView.Columns(8).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")

        BatchContentView.Attributes("bordercolor") = "#666666"
        BatchContentView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        BatchContentView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        BatchContentView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        BatchContentView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        BatchContentView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_porder")
        BatchContentView.Columns(6).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")

        TjReportView.Attributes("bordercolor") = "#666666"
        TjReportView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        TjReportView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        TjReportView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        TjReportView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")
        TjReportView.Columns(5).HeaderText = iMessage.GetString("btn_Query")
        TjReportView.Columns(6).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
        TjReportView.Columns(7).HeaderText = iMessage.GetString("gen01fieldg_extbname")

        NewFormView.Attributes("bordercolor") = "#666666"
        NewFormView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        NewFormView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        NewFormView.Columns(3).HeaderText = iMessage.GetString("gen01fieldg_codeft")
        NewFormView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_fieldtype")
        NewFormView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_porder")
        NewFormView.Columns(6).HeaderText = iMessage.GetString("btn_Query")
        NewFormView.Columns(7).HeaderText = iMessage.GetString("gen01fieldg_ishplink")
        NewFormView.Columns(9).HeaderText = iMessage.GetString("gen01fieldg_extbname")
        NewFormView.Columns(10).HeaderText = iMessage.GetString("gen01fieldg_isorder")
        NewFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
        NewFormView.Columns(12).HeaderText = iMessage.GetString("btn_Export")
        NewFormView.Columns(13).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")

    End Sub
    ''' <summary>
    ''' Each Query handler reloads just one view and registers its script. It does not repeat the
    ''' gid lookups, the header labels or the column visibility settings made in QueryAction.
    ''' </summary>
    Protected Sub MasterGridQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MasterGridQuery.Click
        ReturnGridView(MasterGridView, UpdatePanel1, "g")
        MasterGridView.RegisterScript()
    End Sub

    Private Sub MasterFormQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MasterFormQuery.Click
        ReturnGridView(MasterFormView, UpdatePanel2, "f")
        MasterFormView.RegisterScript()
    End Sub

    Private Sub DetailGridQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailGridQuery.Click
        ReturnGridView(DetailGridView, UpdatePanel3, "bg")
        DetailGridView.RegisterScript()
    End Sub

    Private Sub DetailFormQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailFormQuery.Click
        ReturnGridView(DetailFormView, UpdatePanel4, "bf")
        DetailFormView.RegisterScript()
    End Sub

    ''' <summary>
    ''' Reloads the content view only; ReportAllQuery_Click pairs it with the query view.
    ''' </summary>
    Private Sub ReportContentQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportContentQuery.Click
        ReturnGridView(ReportContentView, UpdatePanel7, "rc")
        ReportContentView.RegisterScript()
    End Sub

    Private Sub ReportQueryQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportQueryQuery.Click
        ReturnGridView(ReportQueryView, UpdatePanel6, "rq")
        ReportQueryView.RegisterScript()
    End Sub

    Private Sub BatchQueryQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchQueryQuery.Click
        ReturnGridView(BatchQueryView, UpdatePanel16, "bq")
        BatchQueryView.RegisterScript()
    End Sub

    Private Sub BatchContentQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchContentQuery.Click
        ReturnGridView(BatchContentView, UpdatePanel18, "bc")
        BatchContentView.RegisterScript()
    End Sub

    Private Sub TjReportQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TjReportQuery.Click
        ReturnGridView(TjReportView, UpdatePanel19, "")
        TjReportView.RegisterScript()
    End Sub

    ''' <summary>
    ''' Runs the query view before the content view. The called handlers never read sender or e, so
    ''' passing Nothing is enough; an exception in the first call stops the second.
    ''' </summary>
    Private Sub BatchAllQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchAllQuery.Click
        BatchQueryQuery_Click(Nothing, Nothing)
        BatchContentQuery_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Same chaining for the report pair: ReportQueryView first, then ReportContentView.
    ''' </summary>
    Private Sub ReportAllQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportAllQuery.Click
        ReportQueryQuery_Click(Nothing, Nothing)
        ReportContentQuery_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Copies the settings of the apmodelg records matching new_gid into the new_ fields, then
    ''' loads NewFormView and sets up its columns for the form type just read.
    ''' </summary>
    Private Sub NewFormQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewFormQuery.Click
        ' Single quotes in new_gid are doubled so the value stays one quoted literal inside the
        ' filter expression; for example a'b becomes gid='a''b'. Rows come back ordered by gid.
        Dim datarows() As DataRow = DataAccess.iXmlProvider.SelectRecords("apmodelg", "gid='" & Replace(new_gid.iValue, "'", "''") & "'", "gid asc")
        Dim row As DataRow
        ' A DBNull column leaves its field at its prior value, and with no matching row every
        ' field keeps its old value; if several rows match, each field ends with the value from
        ' the last row where that column is not null.
        For Each row In datarows
            If Not IsDBNull(row("formtype")) Then new_formtype.iValue = row("formtype")
            If Not IsDBNull(row("formpage")) Then new_formpage.iValue = row("formpage")
            If Not IsDBNull(row("isfax")) Then new_isfax.iValue = row("isfax")
            If Not IsDBNull(row("numonpage")) Then new_numonpage.iValue = row("numonpage")
            If Not IsDBNull(row("parentpage")) Then new_parentpage.iValue = row("parentpage")
            If Not IsDBNull(row("qryfilter")) Then new_qryfilter.iValue = row("qryfilter")
            If Not IsDBNull(row("addcondition")) Then new_addcondition.iValue = row("addcondition")
            If Not IsDBNull(row("delcondition")) Then new_delcondition.iValue = row("delcondition")
            If Not IsDBNull(row("editcondition")) Then new_editcondition.iValue = row("editcondition")
            If Not IsDBNull(row("maintitle")) Then new_maintitle.iValue = row("maintitle")
            If Not IsDBNull(row("mtalign")) Then new_mtalign.iValue = row("mtalign")
        Next
        datarows = Nothing
        ' The load and setNewGridViewAttributes run after the loop, so new_formtype holds this
        ' record's form type when the record has one, and otherwise the value from before.
        ReturnGridView(NewFormView, upNew, "new")
        setNewGridViewAttributes(new_formtype.iValue)
        NewFormView.RegisterScript()
        ' Registered against upNew so the call is sent with the partial postback that refreshes
        ' that panel. The String type and the key ax identify it, so a second registration with
        ' the same pair in one request is ignored, and True wraps the call in script tags.
        ScriptManager.RegisterStartupScript(upNew, GetType(String), "ax", "initalGridScript(""NewFormView"");", True)
    End Sub
End Class
