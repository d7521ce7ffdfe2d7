Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports System.Data
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class gen03Form
    Inherits System.Web.UI.Page

    Dim tt As String
    ''' <summary>
    ''' Runs its setup only on the first request for the page. Without the npg=newload query value
    ''' it needs a pgid, loads the program's record, resolves the group ids for its codept, fills
    ''' the settings controls and binds the field views. With npg=newload it hides the ishow panel
    ''' and restores pid from the session. Later postbacks rebuild views only through the query
    ''' button handlers, which call ReturnGridView.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' On a postback nothing below runs, so view data and control values come from what the
        ' button handlers and the controls themselves carry across requests.
        If IsPostBack Then
            Exit Sub
        End If

        ' Headers are set before any binding. codept is read inside setGridViewAttributes before
        ' the program record is loaded below, so its codept-dependent column bindings here use the
        ' control's current value. ReturnGridView calls it again once codept holds the loaded
        ' value.
        setGridViewAttributes()

        ' Any request whose npg value is not exactly "newload" is treated as opening an existing
        ' program, including one with no npg at all.
        If (Request.QueryString("npg") <> "newload") Then
            ' Request("pgid") looks through the query string, form, cookies and server variables
            ' together, so pgid may arrive by any of these, not only the URL.
            If String.IsNullOrEmpty(Request("pgid")) Then
                ' Shows an alert and then sends the browser to this page with npg=newload, which
                ' lands in the Else branch below instead of failing on an empty pgid.
                iMessage.MsgBox(Me, "这支程式已经被删除", "document.location.href='gen03Form.aspx?npg=newload';")
                Exit Sub
            End If

            ' Loads the apmodel record for the requested pgid through panel1, passing the full
            ' query string. pgid, pid and codept are read immediately afterwards and set nowhere
            ' else on this path, so their values for the rest of the load come from here.
            Dim row As DataRow = iXmlProcess.db_Query_RunTime(panel1, Request("pgid"), "apmodel", Request.QueryString)

            ' Collects a condition of the form gid<>'x' and gid<>'y' over the group ids resolved
            ' by the branch that matches codept. It stays Nothing when codept matches no branch.
            Dim gidand As String

            Dim t_pgid As String = pgid.iValue
            ' Each codept value needs a different set of group ids. GetGid is asked for the id
            ' under a suffix: "g" for the master grid, "f" for the master form, "bg" for the
            ' detail grid and "bf" for the detail form. For example, codept "11" resolves all
            ' four, while "19" resolves only "g".
            If codept.iValue = "14" Or codept.iValue = "01" Then
                ' The empty Catch keeps the page loading when a lookup throws, and the hidden
                ' field keeps whatever value it had. Because both calls share one Try, a failure
                ' on "g" also skips "f". QueryAction repeats these lookups with a separate Try for
                ' each id.
                Try
                    g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                    f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                Catch ex As Exception
                End Try
                ' Example: with g_gid "A" and f_gid "B" this gives " gid<>'A' and gid<>'B'". The
                ' values are concatenated as they are, without passing through FilterValue.
                gidand = " gid<>'" & g_gid.iValue & "' and gid<>'" & f_gid.iValue & "'"
            ElseIf codept.iValue = "19" Then
                Try
                    g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                Catch ex As Exception
                End Try
                gidand = " gid<>'" & g_gid.iValue & "'"
            ElseIf codept.iValue = "11" Or codept.iValue = "09" Then '多单头多单身
                Try
                    g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                    f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                    bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")
                    bf_gid.iValue = ModularService.GetGid(pgid.iValue, "bf")
                Catch ex As Exception

                End Try
                ' The four-group case builds the condition in two steps. For g, f, bg and bf ids
                ' A, B, C and D the result is "gid<>'A' and gid<>'B' and gid<>'C' and gid<>'D'".
                gidand = "gid<>'" & g_gid.iValue & "' and gid<>'" & f_gid.iValue & "'"
                gidand = gidand & " and gid<>'" & bg_gid.iValue & "' and gid<>'" & bf_gid.iValue & "'"
            ElseIf codept.iValue = "17" Then '无单头多单身
                Try
                    g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                    f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                    bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")
                Catch ex As Exception
                End Try
                gidand = "gid<>'" & g_gid.iValue & "' and gid<>'" & f_gid.iValue & "'"
                gidand = gidand & " and gid<>'" & bg_gid.iValue & "'"
            ElseIf codept.iValue = "12" Then '多单头无单身
                Try
                    g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                    f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                    bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")
                    bf_gid.iValue = ModularService.GetGid(pgid.iValue, "bf")
                Catch ex As Exception
                End Try
                gidand = "gid<>'" & g_gid.iValue & "' and gid<>'" & f_gid.iValue & "'"
                gidand = gidand & " and gid<>'" & bg_gid.iValue & "' and gid<>'" & bf_gid.iValue & "'"

            ElseIf codept.iValue = "03" Then
                ' For codept "03" the batch group id comes from the apmodelg record keyed by pgid
                ' rather than from GetGid. When no record is found, batch_gid keeps its previous
                ' value.
                Dim xrow As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", pgid.iValue)
                If Not xrow Is Nothing Then
                    batch_gid.iValue = xrow("gid")
                End If
                gidand = " gid<>'" & batch_gid.iValue & "'"

            ElseIf codept.iValue = "15" Or codept.iValue = "08" Or codept.iValue = "05" Or codept.iValue = "04" Then
                ' Report-type codepts read the report group id the same way. Here a missing record
                ' and a DBNull gid both leave report_gid unchanged.
                Dim xrow As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", pgid.iValue)

                If (Not xrow Is Nothing) AndAlso (Not IsDBNull(xrow("gid"))) Then
                    report_gid.iValue = xrow("gid")
                End If
                gidand = " gid<>'" & report_gid.iValue & "'"

            End If

            ' These session entries carry the program across requests. The newload branch reads
            ' gen01_pid back when the page is opened without a program.
            Session("gen01_pid") = pid.iValue
            Session("gen01_pgid") = pgid.iValue
            ' oPid holds pid in a field the client can read.
            oPid.Value = pid.iValue
            ' Sets the client variable ParentPage_NPG to an empty string for a loaded program. The
            ' newload branch registers the same key with "newload", and only one branch runs per
            ' request.
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "seteb", "ParentPage_NPG='';", True)

            ' LoadData must follow the gid resolution above, since it filters apmodelg by g_gid,
            ' batch_gid and report_gid. QueryAction then resolves the ids again and binds the
            ' views that match codept.
            LoadData()
            QueryAction()

            ' The form type can only be read on this page. It is set by LoadData just above and
            ' then picks which label key applies.
            g_formtype.ReadOnly = True
            ' Form-type values "f" and "bf" use the label key for fields per row. Every other
            ' value, including an empty one, uses the key for number on page.
            If (g_formtype.SelectedValue = "f") Or (g_formtype.SelectedValue = "bf") Then
                g_ILiteral12.Key = "GEN01MODELG_FIELDPERROW"
            Else
                g_ILiteral12.Key = "GEN01MODELG_NUMONPAGE"
            End If

            ishow.Visible = True
        Else
            ishow.Visible = False
            ' Restores pid saved by an earlier load in this session. With no earlier load the
            ' session value is Nothing.
            pid.iValue = Session("gen01_pid")
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "seteb", "ParentPage_NPG='newload';", True)
        End If

    End Sub

    ''' <summary>
    ''' Works in two passes. First it resolves the group ids for codept, with each GetGid call in
    ''' its own Try, so one failing id leaves the others set. Then it binds the views that match
    ''' codept. The suffix passed to ReturnGridView decides which gid filter and source table are
    ''' used. The two passes group codepts differently: "04" resolves like the other report codepts
    ''' but binds only TjReportView.
    ''' </summary>
    Private Sub QueryAction()
        If codept.iValue = "14" Or codept.iValue = "01" Then
            Try
                g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
            Catch ex As Exception
            End Try
            Try
                f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
            Catch ex As Exception
            End Try
        ElseIf codept.iValue = "19" Then
            Try
                g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
            Catch ex As Exception
            End Try
        ElseIf codept.iValue = "11" Or codept.iValue = "09" Then '多单头多单身
            Try
                g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
            Catch ex As Exception
            End Try
            Try
                f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
            Catch ex As Exception
            End Try
            Try
                bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")

            Catch ex As Exception
            End Try
            Try
                bf_gid.iValue = ModularService.GetGid(pgid.iValue, "bf")
            Catch ex As Exception
            End Try

        ElseIf codept.iValue = "17" Then '无单头多单身
            Try
                g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
            Catch ex As Exception
            End Try
            Try
                f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
            Catch ex As Exception
            End Try
            Try
                bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")

            Catch ex As Exception
            End Try

        ElseIf codept.iValue = "12" Then '多单头无单身
            Try
                g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
            Catch ex As Exception
            End Try
            Try
                f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
            Catch ex As Exception
            End Try
            Try
                bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")

            Catch ex As Exception
            End Try

            Try
                bf_gid.iValue = ModularService.GetGid(pgid.iValue, "bf")
            Catch ex As Exception
            End Try

        ElseIf codept.iValue = "03" Then
            ' SelectSingleRecordRunTime takes pgid.Text as well as the key. When no record is
            ' found, indexing the result throws, the Catch swallows it, and batch_gid keeps its
            ' value.
            Try
                batch_gid.iValue = iXmlProvider.SelectSingleRecordRunTime("apmodelg", pgid.Text, pgid.iValue)("gid")
            Catch ex As Exception
            End Try
        Else
            ' Covers every codept not listed above, including "15", "08", "05", "04" and any
            ' unknown value, so all of these read report_gid from apmodelg.
            Try
                report_gid.iValue = iXmlProvider.SelectSingleRecordRunTime("apmodelg", pgid.Text, pgid.iValue)("gid")
            Catch ex As Exception
            End Try
        End If

        Select Case codept.iValue
            Case "14", "01"
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
            Case "19"
                ' setGridViewAttributes, which runs inside ReturnGridView, applies the same fnameg
                ' binding for codept "19".
                DirectCast(MasterGridView.Columns(2), iBoundField).DataField = "fnameg"
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
            Case "11", "09"
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                ReturnGridView(DetailGridView, UpdatePanel3, "bg")
                ReturnGridView(DetailFormView, UpdatePanel4, "bf")
            Case "17"
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                ReturnGridView(DetailGridView, UpdatePanel3, "bg")
            Case "04"
                ' An empty suffix reaches ReturnGridView's Case Else. That filters on gid equal to
                ' pgid itself and sorts query fields first.
                ReturnGridView(TjReportView, UpdatePanel19, "")
            Case "12"
                ReturnGridView(MasterGridView, UpdatePanel1, "g")
                ReturnGridView(MasterFormView, UpdatePanel2, "f")
                ReturnGridView(DetailGridView, UpdatePanel3, "bg")
                ReturnGridView(DetailFormView, UpdatePanel4, "bf")
            Case "03"
                ReturnGridView(BatchContentView, UpdatePanel18, "bc")
            Case Else
                ' Any codept not named here, such as "15", "08" or "05", gets both the report
                ' query view and the report content view.
                ReturnGridView(ReportQueryView, UpdatePanel6, "rq")
                ReturnGridView(ReportContentView, UpdatePanel7, "rc")
        End Select

    End Sub

#Region "Tab资料设置"

    ''' <summary>
    ''' Sets a border colour and localized header texts, by resource key, on all eight field views.
    ''' Column indexes are positional and must match the columns declared in the page markup.
    ''' Columns left out here keep their markup headers. The codept check decides what
    ''' MasterGridView columns 2 and 6 bind to. Because ReturnGridView calls this before every bind,
    ''' the bindings follow the codept value at bind time.
    ''' </summary>
    Private Sub setGridViewAttributes()
        MasterGridView.Attributes("bordercolor") = "#666666"
        MasterGridView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        ' For codept "19", column 2 shows fnameg and column 6 shows allownullg under the
        ' allow-null header. Otherwise they show fname and IsPrint under the export header.
        ' MasterGridView_RowDataBound uses the same codept test to disable cell 5.
        If (codept.iValue = "19") Then
            DirectCast(MasterGridView.Columns(2), iBoundField).DataField = "fnameg"
            DirectCast(MasterGridView.Columns(6), iBoundField).DataField = "allownullg"
            MasterGridView.Columns(6).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")
        Else
            DirectCast(MasterGridView.Columns(2), iBoundField).DataField = "fname"
            DirectCast(MasterGridView.Columns(6), iBoundField).DataField = "IsPrint"
            MasterGridView.Columns(6).HeaderText = iMessage.GetString("btn_Export")
        End If


        MasterGridView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        MasterGridView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")
        MasterGridView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
        MasterGridView.Columns(7).HeaderText = iMessage.GetString("gen01fieldg_precision")
        MasterGridView.Columns(8).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        MasterGridView.Columns(9).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")


        MasterFormView.Attributes("bordercolor") = "#666666"
        MasterFormView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        MasterFormView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        ' Substring(2) drops the first two characters of the localized text. A resource string
        ' shorter than two characters would throw ArgumentOutOfRangeException here.
        MasterFormView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder").Substring(2)
        MasterFormView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay").Substring(2)
        ' Columns 5 to 8 of the master form are the display, read-only-on-add, read-only-on-edit
        ' and allow-null columns. MasterFormView_RowDataBound disables these cells by the same
        ' indexes.
        MasterFormView.Columns(6).HeaderText = iMessage.GetString("readonlyadd")
        MasterFormView.Columns(7).HeaderText = iMessage.GetString("readonlyedit")
        MasterFormView.Columns(8).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")
        MasterFormView.Columns(9).HeaderText = iMessage.GetString("gen01fieldf_colspan")
        MasterFormView.Columns(10).HeaderText = iMessage.GetString("gen01fieldg_precision")
        MasterFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        MasterFormView.Columns(12).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")


        DetailGridView.Attributes("bordercolor") = "#666666"
        DetailGridView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        DetailGridView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        DetailGridView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")
        DetailGridView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_isdisplaygrid")
        ' Cell 7 of the detail grid is the allow-null column. DetailGridView_RowDataBound disables
        ' it for codept "17" when allownull is "0".
        DetailGridView.Columns(7).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")
        DetailGridView.Columns(8).HeaderText = iMessage.GetString("gen01fieldg_isorder")
        DetailGridView.Columns(9).HeaderText = iMessage.GetString("gen01fieldg_precision")
        DetailGridView.Columns(10).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        DetailGridView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")


        DetailFormView.Attributes("bordercolor") = "#666666"
        DetailFormView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        DetailFormView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        DetailFormView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")
        DetailFormView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
        DetailFormView.Columns(6).HeaderText = iMessage.GetString("readonlyadd")
        DetailFormView.Columns(7).HeaderText = iMessage.GetString("readonlyedit")
        DetailFormView.Columns(8).HeaderText = iMessage.GetString("gen01fieldf_AllowNull")
        DetailFormView.Columns(9).HeaderText = iMessage.GetString("gen01fieldf_colspan")
        DetailFormView.Columns(10).HeaderText = iMessage.GetString("gen01fieldg_precision")
        DetailFormView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        DetailFormView.Columns(12).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")

        ReportQueryView.Attributes("bordercolor") = "#666666"
        ReportQueryView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        ReportQueryView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        ReportQueryView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        ReportQueryView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")

        ReportContentView.Attributes("bordercolor") = "#666666"
        ReportContentView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        ReportContentView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        ReportContentView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")
        ReportContentView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
        ReportContentView.Columns(8).HeaderText = iMessage.GetString("gen01fieldg_precision")
        ReportContentView.Columns(9).HeaderText = iMessage.GetString("gen01fieldg_separator")
        ReportContentView.Columns(10).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        ReportContentView.Columns(11).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")


        BatchContentView.Attributes("bordercolor") = "#666666"
        BatchContentView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        BatchContentView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        BatchContentView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")
        BatchContentView.Columns(5).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        BatchContentView.Columns(6).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")

        TjReportView.Attributes("bordercolor") = "#666666"
        TjReportView.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fid")
        TjReportView.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_fname")
        TjReportView.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_porder")
        TjReportView.Columns(5).HeaderText = iMessage.GetString("btn_Query")
        TjReportView.Columns(6).HeaderText = iMessage.GetString("gen01fieldg_IsDisplay")
        TjReportView.Columns(7).HeaderText = iMessage.GetString("gen01fieldg_precision")
        TjReportView.Columns(8).HeaderText = iMessage.GetString("gen01fieldg_titleStyles")
        TjReportView.Columns(9).HeaderText = iMessage.GetString("gen01fieldg_dataStyles")
    End Sub
    ''' <summary>
    ''' Each query button rebinds only its own view into its own update panel. It uses the same
    ''' view, panel and suffix pairing as QueryAction, so a single view can be refreshed without
    ''' reloading the others.
    ''' </summary>
    Protected Sub MasterGridQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MasterGridQuery.Click
        ReturnGridView(MasterGridView, UpdatePanel1, "g")
    End Sub

    Private Sub MasterFormQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MasterFormQuery.Click
        ReturnGridView(MasterFormView, UpdatePanel2, "f")
    End Sub

    Private Sub DetailGridQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailGridQuery.Click
        ReturnGridView(DetailGridView, UpdatePanel3, "bg")
    End Sub

    Private Sub DetailFormQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailFormQuery.Click
        ReturnGridView(DetailFormView, UpdatePanel4, "bf")
    End Sub

    Private Sub ReportContentQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportContentQuery.Click
        ReturnGridView(ReportContentView, UpdatePanel7, "rc")
    End Sub

    Private Sub ReportQueryQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportQueryQuery.Click
        ReturnGridView(ReportQueryView, UpdatePanel6, "rq")
    End Sub

    Private Sub BatchContentQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchContentQuery.Click
        ReturnGridView(BatchContentView, UpdatePanel18, "bc")
    End Sub

    Private Sub TjReportQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TjReportQuery.Click
        ReturnGridView(TjReportView, UpdatePanel19, "")
    End Sub

    ''' <summary>
    ''' Passes Nothing for sender and e, which the batch content handler does not read.
    ''' </summary>
    Private Sub BatchAllQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchAllQuery.Click
        BatchContentQuery_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Refreshes the report query view first and then the report content view. It does this by
    ''' calling both button handlers directly.
    ''' </summary>
    Private Sub ReportAllQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportAllQuery.Click
        ReportQueryQuery_Click(Nothing, Nothing)
        ReportContentQuery_Click(Nothing, Nothing)
    End Sub


#Region "~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~"
    ''' <summary>
    ''' Builds a throwaway table, apfield2, with string columns and fills it with the field rows for
    ''' one view. Rows come from apfieldquery or apfield, filtered by group id and allowcustom='1'
    ''' and sorted by display order. Each row also has to pass a second allowcustom check. Codes are
    ''' turned into readable names, and the table is bound to the view, which is tied to its update
    ''' panel. Report and batch views with no rows get one blank row marked as an add row.
    ''' </summary>
    Private Sub ReturnGridView(ByVal inGridView As iEditGridView, ByVal Up As UpdatePanel, ByVal PageType As String)
        ' Column bindings can change with codept, so headers and data fields are refreshed before
        ' every bind.
        setGridViewAttributes()
        Dim DataTableCopy As Boolean = False
        Dim StrWhere As String = ""
        Dim rows() As DataRow
        ' Every column is typed String. Column names must match the DataField names of the bound
        ' columns, including fnameg, allownullg and IsPrint, which setGridViewAttributes switches
        ' between.
        Dim tb As DataTable = New DataTable("apfield2")
        tb.Columns.Add(New DataColumn("fid", GetType(String)))
        tb.Columns.Add(New DataColumn("fname", GetType(String)))
        tb.Columns.Add(New DataColumn("codeft", GetType(String)))
        tb.Columns.Add(New DataColumn("codeftg", GetType(String)))
        tb.Columns.Add(New DataColumn("codeftname", GetType(String)))
        tb.Columns.Add(New DataColumn("codeftgname", GetType(String)))
        tb.Columns.Add(New DataColumn("fieldtype", GetType(String)))
        tb.Columns.Add(New DataColumn("isdisplay", GetType(String)))
        tb.Columns.Add(New DataColumn("isquery", GetType(String)))
        tb.Columns.Add(New DataColumn("isdisable", GetType(String)))

        tb.Columns.Add(New DataColumn("porder", GetType(String)))
        tb.Columns.Add(New DataColumn("porderg", GetType(String)))

        tb.Columns.Add(New DataColumn("codedf", GetType(String)))
        tb.Columns.Add(New DataColumn("codedfname", GetType(String)))

        tb.Columns.Add(New DataColumn("isgroup", GetType(String)))

        tb.Columns.Add(New DataColumn("grouptype", GetType(String)))
        tb.Columns.Add(New DataColumn("totaltype", GetType(String)))

        tb.Columns.Add(New DataColumn("fnameg", GetType(String)))
        tb.Columns.Add(New DataColumn("allownull", GetType(String)))
        tb.Columns.Add(New DataColumn("IsPrint", GetType(String)))

        tb.Columns.Add(New DataColumn("memo", GetType(String)))
        tb.Columns.Add(New DataColumn("ishplink", GetType(String)))

        tb.Columns.Add(New DataColumn("extbname", GetType(String)))
        tb.Columns.Add(New DataColumn("isorder", GetType(String))) 'gen01fieldf_isorder 0:无 1;升序 2:降序

        tb.Columns.Add(New DataColumn("isordername", GetType(String)))

        tb.Columns.Add(New DataColumn("autopb", GetType(String))) 'gen01fieldf_autopb

        tb.Columns.Add(New DataColumn("fieldtypename", GetType(String)))

        tb.Columns.Add(New DataColumn("IsDisplayqr", GetType(String)))

        tb.Columns.Add(New DataColumn("titlekey1", GetType(String)))
        tb.Columns.Add(New DataColumn("titlekey2", GetType(String)))
        tb.Columns.Add(New DataColumn("titlekey3", GetType(String)))
        tb.Columns.Add(New DataColumn("changeby", GetType(String)))

        tb.Columns.Add(New DataColumn("changebyg", GetType(String)))
        tb.Columns.Add(New DataColumn("autopbg", GetType(String)))
        tb.Columns.Add(New DataColumn("allownullg", GetType(String)))
        tb.Columns.Add(New DataColumn("colspan", GetType(String)))
        tb.Columns.Add(New DataColumn("precision", GetType(String)))
        tb.Columns.Add(New DataColumn("separator", GetType(String)))

        Dim sortcol As String = ""
        Dim filtercol As String = ""
        Dim row As DataRow
        Dim extbname As String = ""
        Dim str As String = ""

        ' The filter picks the group whose fields are shown. For "g", "f", "bg" and "bf" the
        ' suffix is appended to pgid, so pgid "P" with "bg" filters gid='Pbg'. "bc" and "bq" use
        ' batch_gid. "rq", "rc" and anything else use pgid itself.
        Select Case PageType
            Case "rq"
                Select Case codept.iValue
                    ' For codept "04" the report query view lists query fields first (isquery
                    ' desc) and then by porder. Other codepts sort query fields by porderg.
                    Case "04"
                        filtercol = "gid='" + FilterValue(pgid.iValue) + "'"
                        sortcol = "isquery desc,porder asc"
                    Case Else
                        filtercol = "gid='" + FilterValue(pgid.iValue) + "'"
                        sortcol = "porderg asc"
                End Select
            Case "rc"
                filtercol = "gid='" + FilterValue(pgid.iValue) + "'"
                sortcol = "porder asc"
            Case "bc"
                filtercol = "gid='" + FilterValue(batch_gid.iValue) + "'"
                sortcol = "porder asc"
            Case "bq"
                filtercol = "gid='" + FilterValue(batch_gid.iValue) + "'"
                sortcol = "porderg asc"

            Case "bg"
                filtercol = "gid='" + FilterValue(pgid.iValue + PageType) + "'"
                sortcol = "porder asc"
                extbname = "gen01fieldg.aspx?pgid=" & pgid.iValue & "&pid=" & pid.iValue & "&gid=" & pgid.iValue & PageType & "&fid="
            Case "bf"
                filtercol = "gid='" + FilterValue(pgid.iValue + PageType) + "'"
                sortcol = "porder asc"
            Case "g"
                filtercol = "gid='" + FilterValue(pgid.iValue + PageType) + "'"
                sortcol = "porder asc"
            Case "f"
                filtercol = "gid='" + FilterValue(pgid.iValue + PageType) + "'"
                sortcol = "porder asc"
            Case Else
                filtercol = "gid='" + FilterValue(pgid.iValue) + "'"
                sortcol = "isquery desc,porder asc"
        End Select

        Dim tableName As String = ""

        ' Every filter ends up requiring allowcustom='1'. For example, pgid "P" with "f" gives
        ' "gid='Pf' and allowcustom='1'".
        If String.IsNullOrEmpty(filtercol) Then
            filtercol = "allowcustom='1'"
        Else
            filtercol = filtercol & " and allowcustom='1'"
        End If


        ' Query-field views ("bq", "rq") read apfieldquery, except under codept "04", whose query
        ' fields come from apfield. Every other suffix reads apfield. VB's Or and And evaluate
        ' both sides, and all the comparisons here are on plain strings.
        If ((PageType = "bq" Or PageType = "rq") And codept.iValue <> "04") Then
            tableName = "apfieldquery"
            ' The RunTime selector gets pgid.Text along with the filter and sort. The non-RunTime
            ' SelectSingleRecord below is passed only the table and key.
            rows = iXmlProvider.SelectRecordsRunTime(tableName, pgid.Text, filtercol, sortcol)
        Else
            tableName = "apfield"
            rows = iXmlProvider.SelectRecordsRunTime(tableName, pgid.Text, filtercol, sortcol)
        End If


        For Each row In rows
            ' Records in these tables are keyed by the pair (fid, gid), in that order.
            Dim pk As Object() = {row("fid"), row("gid")}
            Dim allowcustom As String = "0"
            ' A second lookup of the same key decides whether the row is kept. If a record is
            ' found, its allowcustom must be "1". If none is found, the row is kept. So a row
            ' appears only if it passes both the RunTime filter and this check.
            Dim zrow As DataRow = iXmlProvider.SelectSingleRecord(tableName, pk)
            If Not zrow Is Nothing Then
                allowcustom = zrow("allowcustom")
            Else
                allowcustom = "1"
            End If
            zrow = Nothing
            If (allowcustom = "1") Then

                Dim rowf As DataRow = tb.NewRow()
                rowf("fid") = row("fid")
                rowf("fname") = row("fname")
                rowf("codeft") = row("codeft")
                rowf("codeftg") = row("codeftg")
                ' The display names for the control-type codes come from the lookup returned by
                ' ModularService.ReturnControlTypeNV, indexed by the code as text. The lookup is
                ' fetched again for each of the two columns on every row.
                rowf("codeftname") = ModularService.ReturnControlTypeNV()(row("codeft").ToString())
                rowf("codeftgname") = ModularService.ReturnControlTypeNV()(row("codeftg").ToString())
                rowf("fieldtype") = row("fieldtype")
                rowf("isdisplay") = row("IsDisplay")
                rowf("isquery") = row("isquery")
                rowf("isdisable") = row("isdisable")

                rowf("porder") = row("porder")
                rowf("porderg") = row("porderg")
                rowf("codedf") = row("codedf")

                Dim codedfname As String = ""
                ' Maps the default-source code to a label. For example, "ds" gives "SQL" and "07"
                ' gives "ThisTime". Any code not listed leaves codedfname empty.
                Select Case row("codedf").ToString()
                    Case "01"
                        codedfname = "Session"
                    Case "02"
                        codedfname = "Table"
                    Case "03"
                        codedfname = "ThisDay"
                    Case "07"
                        codedfname = "ThisTime"
                    Case "04"
                        codedfname = "ThisMonth"
                    Case "05"
                        codedfname = "ThisYear"
                    Case "dc"
                        codedfname = "Constant"
                    Case "ds"
                        codedfname = "SQL"
                End Select

                Dim isordername As String = ""
                ' isorder "1" becomes "Asc" and "2" becomes "Desc". Any other value, including
                ' DBNull, gives an empty name.
                Select Case row("isorder").ToString()
                    Case "0"
                        isordername = "None"
                    Case "1"
                        isordername = "Asc"
                    Case "2"
                        isordername = "Desc"
                End Select

                Dim fieldtypename As String = ""
                ' Maps the stored field-type code to its display name, for example "idy" to
                ' "iDentity". Unknown codes give an empty name.
                Select Case row("fieldtype").ToString()
                    Case "date"
                        fieldtypename = "Date"
                    Case "string"
                        fieldtypename = "String"
                    Case "month"
                        fieldtypename = "YearMonth"
                    Case "idy"
                        fieldtypename = "iDentity"
                    Case "numeric"
                        fieldtypename = "Numeric"
                    Case "money"
                        fieldtypename = "Money"
                    Case "int"
                        fieldtypename = "Integer"
                End Select

                rowf("codedfname") = codedfname
                rowf("isorder") = row("isorder")
                rowf("isordername") = isordername

                rowf("isgroup") = row("isgroup")
                rowf("grouptype") = row("grouptype")
                rowf("totaltype") = row("totaltype")
                rowf("fnameg") = row("fnameg")
                rowf("allownull") = row("allownull")
                rowf("IsPrint") = row("IsPrint")
                rowf("ishplink") = row("ishplink")

                rowf("extbname") = row("extbname")
                rowf("autopb") = row("autopb")

                rowf("memo") = row("memo")

                rowf("fieldtypename") = fieldtypename
                rowf("IsDisplayqr") = row("IsDisplayqr")

                rowf("titlekey1") = row("titlekey1")
                rowf("titlekey2") = row("titlekey2")
                rowf("titlekey3") = row("titlekey3")
                rowf("changeby") = row("changeby")

                rowf("allownullg") = row("allownullg")
                rowf("autopbg") = row("autopbg")
                rowf("changebyg") = row("changebyg")
                rowf("colspan") = row("colspan")
                rowf("precision") = row("precision")
                rowf("separator") = row("separator")

                tb.Rows.Add(rowf)
            End If
        Next
        DataTableCopy = False
        ' Only the report and batch suffixes get a placeholder row when nothing matched, so the
        ' view still shows one row to type into. Master and detail views bind an empty table as it
        ' is.
        If (PageType = "rq" Or PageType = "rc" Or PageType = "bq" Or PageType = "bc" Or PageType = "new") And (tb.Rows.Count = 0) Then
            tb.Rows.Add(tb.NewRow())
            DataTableCopy = True
        End If


        ' The data source is bound before the panel is assigned and the script registered. Rows(0)
        ' below exists only after DataBind has created the rows.
        inGridView.DataSource = tb
        inGridView.DataBind()
        inGridView.iUpdatePanel = Up
        inGridView.RegisterScript()
        If DataTableCopy Then
            ' The placeholder row is tagged with RowState "RowState.Add" and a light green
            ' background. For the "new" suffix it is also hidden with display:none.
            inGridView.Rows(0).Attributes("RowState") = "RowState.Add"
            inGridView.Rows(0).Attributes("bgcolor") = "LightGreen"
            If PageType = "new" Then
                inGridView.Rows(0).Attributes("style") = "display:none"
            End If
        End If
        ' This runs after DataBind and the row attribute changes, which work on inGridView.Rows
        ' rather than on tb.
        tb.Clear()
        tb.Dispose()
        rows = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Doubles every single quote so the value stays inside the quoted literal it is placed in. For
    ''' example, O'Neil becomes O''Neil. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function FilterValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reads apmodelg three times, once for each group id: form settings for g_gid, the batch
    ''' document for batch_gid, and the report layout for report_gid. A column is copied only when
    ''' it is not DBNull, so a missing value leaves the control as it was. If several rows match one
    ''' gid, the last row in ascending gid order wins.
    ''' </summary>
    Private Sub LoadData()
        Dim rows() As DataRow = iXmlProvider.SelectRecordsRunTime("apmodelg", pgid.Text, "gid='" & FilterValue(g_gid.iValue) & "'", "gid asc")
        Dim row As DataRow
        For Each row In rows

            If Not IsDBNull(row("formtype")) Then
                g_formtype.iValue = row("formtype")
            End If
            If Not IsDBNull(row("isfax")) Then
                g_isfax.iValue = row("isfax")
            End If
            If Not IsDBNull(row("numonpage")) Then
                g_numonpage.iValue = row("numonpage")
            End If
            If Not IsDBNull(row("document")) Then
                g_document.iValue = row("document")
            End If

            If Not IsDBNull(row("mtalign")) Then
                ' The checkbox is checked only when mtalign is "2". Any other non-null value
                ' clears it.
                g_mtalign.Checked = (CStr(row("mtalign")) = "2")
            End If


        Next
        rows = Nothing
        ' Only the document column is taken from the batch group's record.
        rows = iXmlProvider.SelectRecordsRunTime("apmodelg", pgid.Text, "gid='" & FilterValue(batch_gid.iValue) & "'", "gid asc")
        For Each row In rows
            If Not IsDBNull(row("document")) Then
                batch_document.iValue = row("document")
            End If
        Next
        rows = Nothing
        ' The report group's record carries the report layout: title and style texts, header and
        ' footer, group and total settings, and paper size with margins.
        rows = iXmlProvider.SelectRecordsRunTime("apmodelg", pgid.Text, "gid='" & FilterValue(report_gid.iValue) & "'", "gid asc")
        For Each row In rows
            If Not IsDBNull(row("maintitletype")) Then
                maintitletype.iValue = row("maintitletype")
            End If
            If Not IsDBNull(row("maintitle")) Then
                maintitle.iValue = row("maintitle")
            End If
            If Not IsDBNull(row("mtStyles")) Then
                mtStyles.iValue = row("mtStyles")
            End If
            If Not IsDBNull(row("pagetitle")) Then
                pagetitle.iValue = row("pagetitle")
            End If
            If Not IsDBNull(row("ptStyles")) Then
                ptStyles.iValue = row("ptStyles")
            End If
            If Not IsDBNull(row("pagenumberstyle")) Then
                pagenumberstyle.iValue = row("pagenumberstyle")
            End If
            If Not IsDBNull(row("pnStyles")) Then
                pnStyles.iValue = row("pnStyles")
            End If
            If Not IsDBNull(row("makedatestyle")) Then
                makedatestyle.iValue = row("makedatestyle")
            End If
            If Not IsDBNull(row("mdStyles")) Then
                mdStyles.iValue = row("mdStyles")
            End If
            If Not IsDBNull(row("gptitlestyle")) Then
                gptitlestyle.iValue = row("gptitlestyle")
            End If
            If Not IsDBNull(row("groupfooter")) Then
                groupfooter.iValue = row("groupfooter")
            End If
            If Not IsDBNull(row("gpdatastyle")) Then
                gpdatastyle.iValue = row("gpdatastyle")
            End If
            If Not IsDBNull(row("totaltitle")) Then
                totaltitle.iValue = row("totaltitle")
            End If
            If Not IsDBNull(row("totalstyle")) Then
                totalstyle.iValue = row("totalstyle")
            End If

            If Not IsDBNull(row("reportheader")) Then
                reportheader.iValue = row("reportheader")
            End If
            If Not IsDBNull(row("rphstyle")) Then
                rphstyle.iValue = row("rphstyle")
            End If
            If Not IsDBNull(row("reportfooter")) Then
                reportfooter.iValue = row("reportfooter")
            End If
            If Not IsDBNull(row("rpfstyle")) Then
                rpfstyle.iValue = row("rpfstyle")
            End If


            ' These paper values are loaded as stored. papersize_SelectedIndexChanged and
            ' paperhv_SelectedIndexChanged overwrite width and height only when one of those
            ' controls changes.
            If Not IsDBNull(row("papersize")) Then
                papersize.iValue = row("papersize")
            End If

            If Not IsDBNull(row("paperhv")) Then
                paperhv.iValue = row("paperhv")
            End If

            If Not IsDBNull(row("paperwidth")) Then
                paperwidth.iValue = row("paperwidth")
            End If

            If Not IsDBNull(row("leftmargin")) Then
                leftmargin.iValue = row("leftmargin")
            End If

            If Not IsDBNull(row("rightmargin")) Then
                rightmargin.iValue = row("rightmargin")
            End If

            If Not IsDBNull(row("paperheight")) Then
                paperheight.iValue = row("paperheight")
            End If
            If Not IsDBNull(row("topmargin")) Then
                topmargin.iValue = row("topmargin")
            End If
            If Not IsDBNull(row("bottommargin")) Then
                bottommargin.iValue = row("bottommargin")
            End If

        Next
        rows = Nothing
    End Sub

    ''' <summary>
    ''' Sets the paper dimensions for the chosen size. A3 is 29.7 by 42, while A4 and any other
    ''' value fall back to 21 by 29.7. When paperhv is "h", height takes the larger number.
    ''' Otherwise the two are swapped, so A3 gives height 29.7 and width 42.
    ''' paperhv_SelectedIndexChanged repeats this logic, so changing either control recomputes both
    ''' values.
    ''' </summary>
    Private Sub papersize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles papersize.SelectedIndexChanged
        Dim ph As String
        Dim pw As String
        Select Case papersize.iValue
            Case "A3"
                pw = "29.7"
                ph = "42"
            Case "A4"
                pw = "21"
                ph = "29.7"
            Case Else
                pw = "21"
                ph = "29.7"
        End Select
        If paperhv.iValue = "h" Then
            paperheight.iValue = ph
            paperwidth.iValue = pw
        Else
            paperheight.iValue = pw
            paperwidth.iValue = ph
        End If
    End Sub

    Private Sub pgid_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.TextChanged

    End Sub


#End Region

    ''' <summary>
    ''' For each data row with a field id, the last two cells are replaced with links that open the
    ''' data-style and title-style windows, and cell 3 with a link to setLanguage. The links carry
    ''' pgid, pid, g_gid and the fid in cell 1. Both codept branches build the same base query.
    ''' Codept "19" uses titlekey2 for the language link and may disable cell 5.
    ''' </summary>
    Private Sub MasterGridView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles MasterGridView.RowDataBound
        Dim fieldQuery As String = ""
        If (codept.iValue = "19") Then
            fieldQuery = "pagetype=custom&tbname=apfield&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & g_gid.iValue & "&fid="
        Else
            fieldQuery = "pagetype=custom&tbname=apfield&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & g_gid.iValue & "&fid="

        End If
        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    ' The fid is added at the end. For example, the query ends in "&gid=A&fid=F1"
                    ' for g_gid "A" and fid "F1".
                    fieldQuery = fieldQuery + gridrows.Cells(1).Text

                    Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                    tblcell.Controls.Clear()
                    Dim ht As HyperLink = New HyperLink
                    ht.Text = "..."
                    ht.Attributes.Add("onclick", "javascript:OpenWindow('dataStyles','" + fieldQuery + "');")
                    ht.CssClass = "linkbutton"
                    tblcell.Controls.Add(ht)


                    tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                    tblcell.Controls.Clear()
                    ht = New HyperLink
                    ht.Text = "..."
                    ht.Attributes.Add("onclick", "javascript:OpenWindow('titleStyles','" + fieldQuery + "');")
                    ht.CssClass = "linkbutton"
                    tblcell.Controls.Add(ht)

                    If (codept.iValue = "19") Then
                        ' The title key and pt=lan1 are added only after both style links are
                        ' built, so only the language link carries them.
                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey2") + "&pt=lan1")
                    Else
                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan1")

                    End If

                    tblcell = gridrows.Cells(3)
                    tblcell.Controls.Clear()
                    ht = New HyperLink
                    ht.Text = "..."

                    ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                    ht.CssClass = "linkbutton"
                    tblcell.Controls.Add(ht)

                    If (codept.iValue = "19") Then
                        ' Looks up the field by (fid, g_gid) with the non-RunTime selector. The
                        ' allowcustom check in ReturnGridView uses the same selector.
                        Dim pk1 As Object() = {gridrows.DataItem("fid"), g_gid.iValue}
                        Dim row As DataRow = iXmlProvider.SelectSingleRecord("apfield", pk1)
                        ' Cell 5 is the grid-display column. It is disabled when the field is
                        ' auto-filled (autopbg "1") or does not allow null (allownullg not "1").
                        If (row("autopbg") = "1") Or (row("allownullg") <> "1") Then
                            gridrows.Cells(5).Attributes("disabled") = "disabled"
                        End If
                        row = Nothing
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Works like the master grid handler but uses f_gid, and only touches rows whose last cell
    ''' already has controls. It then looks up the field with the RunTime selector and disables
    ''' cells 5 to 8 from its flags. Display is disabled for auto-filled or non-nullable fields,
    ''' allow-null for non-nullable fields, read-only-on-add for fields with isdisable "1", and
    ''' read-only-on-edit for fields with isgroup "1".
    ''' </summary>
    Private Sub MasterFormView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles MasterFormView.RowDataBound

        Dim fieldQuery As String = ""

        fieldQuery = "pagetype=custom&tbname=apfield&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & f_gid.iValue & "&fid="


        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    ' Rows whose last cell has no child controls are left exactly as bound.
                    If gridrows.Cells(gridrows.Cells.Count - 1).HasControls() Then '最后一列是button列
                        fieldQuery = fieldQuery + gridrows.Cells(1).Text

                        Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                        tblcell.Controls.Clear()
                        Dim ht As HyperLink = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('dataStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)


                        tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('titleStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan1")


                        tblcell = gridrows.Cells(3)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."

                        ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)


                        Dim pk1 As Object() = {gridrows.DataItem("fid"), f_gid.iValue}
                        ' Unlike the master grid handler, this lookup goes through the RunTime
                        ' selector with pgid.Text.
                        Dim row As DataRow = iXmlProvider.SelectSingleRecordRunTime("apfield", pgid.Text, pk1)
                        If (row("autopb") = "1") Or (row("allownull") <> "1") Then
                            gridrows.Cells(5).Attributes("disabled") = "disabled"
                        End If
                        If (row("allownull") <> "1") Then
                            gridrows.Cells(8).Attributes("disabled") = "disabled"
                        End If
                        If (row("isdisable") = "1") Then
                            gridrows.Cells(6).Attributes("disabled") = "disabled"
                        End If
                        If (row("isgroup") = "1") Then
                            gridrows.Cells(7).Attributes("disabled") = "disabled"
                        End If

                        row = Nothing
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Adds the same three links for the detail grid, with bg_gid as the group. Both codept
    ''' branches produce the same query string and script prefix. Only codept "17" goes on to look
    ''' up the field and disable cells: display, read-only-on-add and allow-null, the last when
    ''' allownull is "0".
    ''' </summary>
    Private Sub DetailGridView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DetailGridView.RowDataBound
        Dim fieldQuery As String = ""

        Dim openWindowScript As String = ""
        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    If gridrows.Cells(gridrows.Cells.Count - 1).HasControls() Then '最后一列是button列
                        fieldQuery = fieldQuery + gridrows.Cells(1).Text

                        Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                        tblcell.Controls.Clear()
                        Dim ht As HyperLink = New HyperLink
                        ht.Text = "..."
                        If (codept.iValue = "17") Or (codept.iValue = "12") Then '无单头多单身
                            fieldQuery = "pagetype=custom&tbname=apfield&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & bg_gid.iValue & "&fid=" & gridrows.Cells(1).Text
                            openWindowScript = "javascript:OpenWindow('dataStyles','"
                        Else
                            fieldQuery = "pagetype=custom&tbname=apfield&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & bg_gid.iValue & "&fid=" & gridrows.Cells(1).Text
                            openWindowScript = "javascript:OpenWindow('dataStyles','"
                        End If
                        ht.Attributes.Add("onclick", openWindowScript + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        If (codept.iValue = "17") Or (codept.iValue = "12") Then '无单头多单身
                            fieldQuery = "pagetype=custom&tbname=apfield&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & bg_gid.iValue & "&fid=" & gridrows.Cells(1).Text
                            openWindowScript = "javascript:OpenWindow('titleStyles','"
                        Else
                            fieldQuery = "pagetype=custom&tbname=apfield&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & bg_gid.iValue & "&fid=" & gridrows.Cells(1).Text
                            openWindowScript = "javascript:OpenWindow('titleStyles','"
                        End If
                        tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", openWindowScript + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        ' From here on, fieldQuery is the titleStyles query plus the title key.
                        ' The language link is built from it.
                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan1")


                        tblcell = gridrows.Cells(3)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        If (codept.iValue = "17") Then '附身多
                            Dim pk1 As Object() = {gridrows.DataItem("fid"), bg_gid.iValue}
                            Dim row As DataRow = iXmlProvider.SelectSingleRecordRunTime("apfield", pgid.Text, pk1)
                            If (row("autopb") = "1") Or (row("allownull") <> "1") Then
                                gridrows.Cells(5).Attributes("disabled") = "disabled"
                            End If
                            If (row("isdisable") = "1") Then
                                gridrows.Cells(6).Attributes("disabled") = "disabled"
                            End If
                            If (row("allownull") = "0") Then
                                gridrows.Cells(7).Attributes("disabled") = "disabled"
                            End If
                            row = Nothing
                        End If
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Adds the three links for the detail form. Its query uses pagetype=bf instead of custom and
    ''' the bf_gid group. No cells are disabled here.
    ''' </summary>
    Private Sub DetailFormView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DetailFormView.RowDataBound
        Dim fieldQuery As String = ""
        fieldQuery = "pagetype=bf&tbname=apfield&pgid=" & pgid.iValue & "&pid=" & pid.iValue & "&gid=" & bf_gid.iValue & "&fid="


        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    If gridrows.Cells(gridrows.Cells.Count - 1).HasControls() Then '最后一列是button列
                        fieldQuery = fieldQuery + gridrows.Cells(1).Text

                        Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                        tblcell.Controls.Clear()
                        Dim ht As HyperLink = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('dataStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)


                        tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('titleStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan1")


                        tblcell = gridrows.Cells(3)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Adds the three links for the batch content view, using batch_gid as the group.
    ''' ReturnGridView filters batch rows by the same batch_gid.
    ''' </summary>
    Private Sub BatchContentView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles BatchContentView.RowDataBound
        Dim fieldQuery As String = ""
        fieldQuery = "pagetype=custom&tbname=apfield&pgid=" & pgid.iValue & "&pid=" & pid.iValue & "&gid=" & batch_gid.iValue & "&fid="


        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    If gridrows.Cells(gridrows.Cells.Count - 1).HasControls() Then '最后一列是button列
                        fieldQuery = fieldQuery + gridrows.Cells(1).Text

                        Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                        tblcell.Controls.Clear()
                        Dim ht As HyperLink = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('dataStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('titleStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan1")


                        tblcell = gridrows.Cells(3)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Adds the three links for the report query view. The query names table apfieldquery and uses
    ''' pt=lan2, while the other views use apfield and pt=lan1. Note that ReturnGridView reads these
    ''' rows from apfield when codept is "04".
    ''' </summary>
    Private Sub ReportQueryView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportQueryView.RowDataBound
        Dim fieldQuery As String = ""
        fieldQuery = "pagetype=" & "custom" & "&tbname=" & "apfieldquery" & "&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & report_gid.iValue & "&fid="

        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    If gridrows.Cells(gridrows.Cells.Count - 1).HasControls() Then '最后一列是button列
                        fieldQuery = fieldQuery + gridrows.Cells(1).Text

                        Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                        tblcell.Controls.Clear()
                        Dim ht As HyperLink = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('dataStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('titleStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan2")


                        tblcell = gridrows.Cells(3)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Adds the three links for the report content view, with report_gid as the group and table
    ''' apfield.
    ''' </summary>
    Private Sub ReportContentView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportContentView.RowDataBound
        Dim fieldQuery As String = ""
        fieldQuery = "pagetype=" & "custom" & "&tbname=" & "apfield" & "&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & report_gid.iValue & "&fid="

        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    If gridrows.Cells(gridrows.Cells.Count - 1).HasControls() Then '最后一列是button列
                        fieldQuery = fieldQuery + gridrows.Cells(1).Text

                        Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                        tblcell.Controls.Clear()
                        Dim ht As HyperLink = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('dataStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('titleStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan1")

                        tblcell = gridrows.Cells(3)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' The group in the links is pgid itself, matching ReturnGridView's filter for the empty suffix
    ''' this view is bound with.
    ''' </summary>
    Private Sub TjReportView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles TjReportView.RowDataBound
        Dim fieldQuery As String = ""

        fieldQuery = "pagetype=" & "custom" & "&tbname=" & "apfield" & "&pgid=" + pgid.iValue + "&pid=" + pid.iValue + "&gid=" & pgid.iValue & "&fid="


        Dim gridrows As GridViewRow = e.Row
        Select Case gridrows.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                If gridrows.Cells(1).Text <> "" Then ''肯定是输入行
                    If gridrows.Cells(gridrows.Cells.Count - 1).HasControls() Then '最后一列是button列
                        fieldQuery = fieldQuery + gridrows.Cells(1).Text

                        Dim tblcell As TableCell = gridrows.Cells(gridrows.Cells.Count - 1)
                        tblcell.Controls.Clear()
                        Dim ht As HyperLink = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('dataStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        tblcell = gridrows.Cells(gridrows.Cells.Count - 2)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:OpenWindow('titleStyles','" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)

                        fieldQuery = fieldQuery + ("&titlekey=" + e.Row.DataItem("titlekey1") + "&pt=lan1")

                        tblcell = gridrows.Cells(3)
                        tblcell.Controls.Clear()
                        ht = New HyperLink
                        ht.Text = "..."
                        ht.Attributes.Add("onclick", "javascript:setLanguage('" + fieldQuery + "');")
                        ht.CssClass = "linkbutton"
                        tblcell.Controls.Add(ht)
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Uses the same size table and orientation swap as papersize_SelectedIndexChanged. For
    ''' example, A4 with paperhv not "h" gives height 21 and width 29.7.
    ''' </summary>
    Private Sub paperhv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles paperhv.SelectedIndexChanged
        Dim ph As String
        Dim pw As String
        Select Case papersize.iValue
            Case "A3"
                pw = "29.7"
                ph = "42"
            Case "A4"
                pw = "21"
                ph = "29.7"
            Case Else
                pw = "21"
                ph = "29.7"
        End Select
        If paperhv.iValue = "h" Then
            paperheight.iValue = ph
            paperwidth.iValue = pw
        Else
            paperheight.iValue = pw
            paperwidth.iValue = ph
        End If
    End Sub

    Private Sub setNewGridViewAttributes(ByVal formtype As String)

    End Sub


End Class
