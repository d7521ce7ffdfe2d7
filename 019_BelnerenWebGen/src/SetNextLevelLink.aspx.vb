' An ASP.NET page where the user picks a target module group through three linked lists (pid, then
' pgid, then gid). It shows that group's parameter fields in a grid, where each field gets a
' source type and a value, and it works out the URL for NextLevelLink. Page_Load rebuilds the
' in-memory dtSchema table on every request. On first load it also fills the lists, preselecting
' them from the gid query string when one is given, and fills QueryDDL and ContentDDL from the
' group named by sourcedataschema. Each selection handler rebinds the lists below it and then
' calls BindGrid, whose grid binding fires IGridView1_RowDataBound to build the editors for each
' row.
Imports System.Data, System.Xml, System.IO, System.IO.Path, System.Web.HttpContext
Imports Belneren.Web.DataAccess, Belneren.Web.Modular, Belneren.Web.UI.WebControls, Belneren.Web.Utility
Partial Public Class SetNextLevelLink
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared filter text that each step overwrites before use; it starts empty, so the first pid
    ''' bind is unfiltered.
    ''' </summary>
    Dim SQLstr As String = ""
    ''' <summary>
    ''' Grid source with one row per parameter field: fid, fname, ftype (Q, T, C or S) and pt, the
    ''' chosen value.
    ''' </summary>
    Dim dtSchema As DataTable
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Created on every request, postbacks included, because the change handlers call BindGrid,
        ' which adds rows to this table.
        dtSchema = New DataTable("dd")
        dtSchema.Columns.Add(New DataColumn("fid", GetType(String)))
        dtSchema.Columns.Add(New DataColumn("fname", GetType(String)))
        dtSchema.Columns.Add(New DataColumn("ftype", GetType(String)))
        dtSchema.Columns.Add(New DataColumn("pt", GetType(String)))

        ' Column 1's header joins two resource strings, parameter plus Name.
        IGridView1.Columns(0).HeaderText = iMessage.GetString("ReportHead_parameter")
        IGridView1.Columns(1).HeaderText = iMessage.GetString("ReportHead_parameter") & iMessage.GetString("Name")
        IGridView1.Columns(2).HeaderText = iMessage.GetString("ReportHead_ftype")
        IGridView1.Columns(3).HeaderText = iMessage.GetString("ReportHead_parametervalue")
        IGridView1.Attributes("bordercolor") = "#666666"
        If IsPostBack = False Then
            ' SQLstr is still empty here, so every approcess row is listed in porder order.
            pid.DataBind(iXmlProvider.GetDataView("approcess", SQLstr, "porder asc"), True)

            Dim pgidValue As String = ""
            ' A gid in the query string is traced back to its pgid and pid so all three lists open
            ' preselected; any exception in this block is caught and ignored, leaving whatever was
            ' bound before it.
            If Request.QueryString("gid") Is Nothing = False Then
                Try
                    pgidValue = DataAccess.ModularService.GetPgid(Request.QueryString("gid"))
                    pid.iValue = DataAccess.ModularService.GetPid(pgidValue)
                    ' Limits pgid to models whose codept is 15, 08 or 05; quotes are doubled so
                    ' values stay inside the filter literals.
                    SQLstr = "pid='" & Replace(pid.iValue, "'", "''") & "' and (codept='15' or codept='08' or codept='05')"
                    pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True, iItemType.ItemIsString, pgidValue)
                    ' Reads pgid.iValue as set by the bind above, so these two binds must stay in
                    ' this order.
                    SQLstr = "pid='" & Replace(pid.iValue, "'", "''") & "' and pgid='" & Replace(pgid.iValue, "'", "''") & "' and formtype<>'f' and formtype<>'bf'"
                    gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True, iItemType.ItemIsString, Request.QueryString("gid"))
                Catch ex As Exception
                End Try

            Else
                ' pid.iValue is whatever the freshly bound pid list reports; this pgid filter has
                ' no codept restriction, unlike the gid and pid-change paths.
                SQLstr = "pid='" & Replace(pid.iValue, "'", "''") & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)

                SQLstr = "pid='" & Replace(pid.iValue, "'", "''") & "' and pgid='" & Replace(pgid.iValue, "'", "''") & "' and formtype<>'f' and formtype<>'bf'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
            End If
            ' IsEdit True makes BindGrid restore existing parameter types and values from the
            ' query string.
            BindGrid(True)
            Dim strsql As String = ""
            ' sourcedataschema names the group whose fields fill the two dropdowns; QueryDDL takes
            ' only fields with isquery='1'.
            strsql = "gid='" & Replace(Request.QueryString("sourcedataschema"), "'", "''") & "' and isquery='1'"
            Dim pagetype As String = DataAccess.ModularService.GetPageType(DataAccess.ModularService.GetPgid(Request.QueryString("sourcedataschema")))
            Dim dt() As DataRow
            ' Groups of page types 03, 05, 08 and 15 keep their query fields in apfieldquery,
            ' ordered by porderg; other types use apfield. The same test recurs in BindGrid and
            ' RowDataBound.
            If pagetype = "03" Or pagetype = "05" Or pagetype = "08" Or pagetype = "15" Then
                dt = iXmlProvider.SelectRecords("apfieldquery", strsql, "porderg asc")
            Else
                dt = iXmlProvider.SelectRecords("apfield", strsql, "porder asc")
            End If
            Dim var As DataRow

            ' The blank first item allows no choice; each entry shows "fname(fid)" and has the fid
            ' as its value.
            QueryDDL.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
            For Each var In dt
                QueryDDL.Items.Add(New System.Web.UI.WebControls.ListItem(var("fname") + "(" + var("fid") + ")", CType(var("fid"), String)))
            Next
            dt = Nothing

            ' ContentDDL lists every apfield row of the source group, whatever its isquery flag or
            ' page type.
            strsql = "gid='" & Replace(Request.QueryString("sourcedataschema"), "'", "''") & "' "
            dt = iXmlProvider.SelectRecords("apfield", strsql, "porder asc")
            Dim var2 As DataRow
            ContentDDL.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
            For Each var2 In dt
                ContentDDL.Items.Add(New System.Web.UI.WebControls.ListItem(var2("fname") + "(" + var2("fid") + ")", CType(var2("fid"), String)))
            Next
            dt = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Rebinds pgid with the codept filter, then gid, which reads pgid's new selection, then the
    ''' grid.
    ''' </summary>
    Protected Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        SQLstr = "pid='" & Replace(pid.iValue, "'", "''") & "' and (codept='15' or codept='08' or codept='05')"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", SQLstr, "porder asc"), True)

        SQLstr = "pid='" & Replace(pid.iValue, "'", "''") & "' and pgid='" & Replace(pgid.iValue, "'", "''") & "' and formtype<>'f' and formtype<>'bf'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
        BindGrid()
    End Sub
    ''' <summary>
    ''' Only the gid list and grid depend on pgid, so pid is left untouched.
    ''' </summary>
    Protected Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        SQLstr = "pid='" & Replace(pid.iValue, "'", "''") & "' and pgid='" & Replace(pgid.iValue, "'", "''") & "' and formtype<>'f' and formtype<>'bf'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SQLstr, "gid desc"), True)
        BindGrid()
    End Sub
    Protected Sub gid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gid.SelectedIndexChanged
        BindGrid()
    End Sub

    ''' <summary>
    ''' Fills dtSchema from the selected group's fields, binds the grid, then derives NextLevelLink
    ''' from the gid record. The page type comes from pgid, but the fields are read for gid.
    ''' </summary>
    Private Sub BindGrid(Optional ByVal IsEdit As Boolean = False)
        ' With no pgid selected the grid is cleared, though the link is still worked out below.
        If pgid.iValue <> "" Then
            Dim pagetype As String = DataAccess.ModularService.GetPageType(pgid.iValue)
            Dim data As DataView
            ' For query page types every apfieldquery row of the gid is used; otherwise only
            ' apfield rows with isquery='1'.
            If pagetype = "03" Or pagetype = "05" Or pagetype = "08" Or pagetype = "15" Then
                data = iXmlProvider.GetDataView("apfieldquery", "gid='" & Replace(gid.iValue, "'", "''") & "'", "porderg asc")
            Else
                data = iXmlProvider.GetDataView("apfield", "gid='" & Replace(gid.iValue, "'", "''") & "' and isquery='1'", "porder asc")
            End If
            For Each var As DataRowView In data
                Dim row As DataRow = dtSchema.NewRow
                row("fid") = var("fid")
                row("fname") = var("fname")
                If IsEdit Then
                    ' The query string key is the field's fid; its value ends in a two-character
                    ' type tag.
                    Dim strtype As String = Request.QueryString(var("fid"))
                    ' Example: "ABC@C" gives ftype C and pt "ABC". An unknown tag such as "XY12"
                    ' leaves ftype unset but still trims pt to "XY".
                    If Len(strtype) >= 2 Then
                        Select Case Right$(strtype, 2)
                            Case "@Q" : row("ftype") = "Q"
                            Case "@T" : row("ftype") = "T"
                            Case "@C" : row("ftype") = "C"
                            Case "@S" : row("ftype") = "S"
                        End Select
                        row("pt") = Left$(strtype, Len(strtype) - 2)
                    Else
                        row("ftype") = ""
                        row("pt") = ""
                    End If
                Else
                    row("ftype") = ""
                    row("pt") = ""
                End If

                dtSchema.Rows.Add(row)
            Next
            IGridView1.DataSource = dtSchema
            IGridView1.DataBind()
        Else
            IGridView1.DataSource = Nothing
            IGridView1.DataBind()
        End If
        ' Runs after both branches, so the grid is tied to UpdatePanel1 and its script is
        ' registered whether or not it has rows.
        IGridView1.iUpdatePanel = UpdatePanel1
        IGridView1.RegisterScript()

        ' The link depends only on gid; with none selected, the link is emptied.
        If gid.iValue <> "" Then
            Dim strlink As String = ""

            ' The gid record is fetched by key; codeap and codept pick a report viewer, and for
            ' codept 05 the reporttype picks one further.
            Dim var3 As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid.iValue)
            If var3("codeap").ToString = "01" Then
                '01报表分析
                Select Case var3("codept").ToString
                    Case "04"
                        strlink = "../sta/ReportForm.aspx"
                    Case "05"
                        If var3("reporttype") = "01" Then
                            strlink = "../sta/ReportViewWithCretiriaDetail.aspx"
                        ElseIf var3("reporttype") = "02" Then
                            strlink = "../sta/ReportViewWithCretiriaGroup.aspx"
                        ElseIf var3("reporttype") = "03" Then
                            strlink = "../sta/ReportViewWithCretiriaSingle.aspx"
                        ElseIf var3("reporttype") = "04" Then
                            strlink = "../sta/ReportViewWithCretiriaAnalyzer.aspx"
                        ElseIf var3("reporttype") = "05" Then
                            strlink = "../sta/ReportViewWithCretiriaDetail2.aspx"
                        ElseIf var3("reporttype") = "06" Then
                            strlink = "../sta/ReportViewWithCretiriaChart.aspx"
                        End If
                    ' Any codept or reporttype not listed leaves strlink empty.
                    Case "15"
                        strlink = "../CrReport/CrReportViewer.aspx"
                    Case "08"
                        strlink = "../RsReport/rsReportViewer.aspx"
                End Select
            Else
                ' Non-report groups link to a page named after the group; pid "hr" with gid "g01"
                ' gives "../hr/g01.aspx".
                strlink = "../" & pid.iValue & "/" & gid.iValue & ".aspx"
            End If
            var3 = Nothing
            NextLevelLink.iValue = strlink
        Else
            NextLevelLink.iValue = ""
        End If


    End Sub
    ''' <summary>
    ''' For each data row, puts a type dropdown in cell 2 and a value editor in cell 3, chosen by
    ''' the row's ftype. Each control's value is also copied into its cell's iValue attribute, and a
    ''' failed assignment is ignored.
    ''' </summary>
    Private Sub IGridView1_RowDataBound(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles IGridView1.RowDataBound
        Dim row As System.Web.UI.WebControls.GridViewRow = e.Row
        Select Case row.RowType
            Case System.Web.UI.WebControls.DataControlRowType.DataRow
                Dim ddl As New iDropDownList
                ddl.Items.Add(New System.Web.UI.WebControls.ListItem("Query Input", "Q"))
                ddl.Items.Add(New System.Web.UI.WebControls.ListItem("Table Value", "T"))
                ddl.Items.Add(New System.Web.UI.WebControls.ListItem("Constant", "C"))
                ddl.Items.Add(New System.Web.UI.WebControls.ListItem("Session", "S"))
                ddl.ID = "ftype"
                ' ftypeChange is a client-side script function run when the type changes.
                ddl.Attributes("onchange") = "ftypeChange(this)"
                row.Cells(2).Controls.Add(ddl)
                Try
                    ddl.iValue = row.DataItem("ftype")
                    row.Cells(2).Attributes("iValue") = ddl.iValue
                Catch ex As Exception

                End Try

                ' C and S take free text; Q, T and an empty ftype get a dropdown of source fields.
                Select Case ddl.iValue
                    Case "C", "S"
                        Dim txt As New iTextBox
                        txt.Width = New System.Web.UI.WebControls.Unit(70)
                        row.Cells(3).Controls.Add(txt)
                        Try
                            txt.iValue = row.DataItem("pt")
                            row.Cells(3).Attributes("iValue") = txt.iValue
                        Catch ex As Exception

                        End Try
                    Case Else
                        Dim strsql As String = ""
                        If ddl.iValue = "Q" Then
                            strsql = "gid='" & Replace(Request.QueryString("sourcedataschema"), "'", "''") & "' and isquery='1'"
                        Else
                            strsql = "gid='" & Replace(Request.QueryString("sourcedataschema"), "'", "''") & "'"
                        End If
                        Dim pagetype As String = DataAccess.ModularService.GetPageType(DataAccess.ModularService.GetPgid(Request.QueryString("sourcedataschema")))
                        Dim data As DataView
                        ' apfieldquery is used only for type Q on query page types; type T always
                        ' reads every apfield row of the source group.
                        If (pagetype = "03" Or pagetype = "05" Or pagetype = "08" Or pagetype = "15") And ddl.iValue = "Q" Then
                            data = iXmlProvider.GetDataView("apfieldquery", strsql, "porderg asc")
                        Else
                            data = iXmlProvider.GetDataView("apfield", strsql, "porder asc")
                        End If
                        Dim ddl2 As New iDropDownList
                        ' The blank first entry lets a row have no field chosen, matching the two
                        ' lists filled in Page_Load.
                        ddl2.Items.Add(New System.Web.UI.WebControls.ListItem("", ""))
                        For Each var2 As DataRowView In data
                            ddl2.Items.Add(New System.Web.UI.WebControls.ListItem(var2("fname") + "(" + var2("fid") + ")", CType(var2("fid"), String)))
                        Next
                        data = Nothing
                        row.Cells(3).Controls.Add(ddl2)
                        Try
                            ddl2.iValue = row.DataItem("pt")
                            row.Cells(3).Attributes("iValue") = ddl2.iValue
                        Catch ex As Exception

                        End Try
                End Select
        End Select

    End Sub
End Class
