' Sets up an editor page for one page group (pgid) and the sub-pages it owns in apmodelg. On first
' load it applies user rights to the button bar and fills the product and ledger-order lists. It
' then either loads an existing record from the query string or, when npg is "newload", prepares a
' blank entry form. For an existing record, codept decides which special gids are looked up and
' kept out of the tab bar; the group rows supply the table names; and every parent/form page
' dropdown is filtered by pgid and formtype. The chosen pid and pgid are stored in Session, and
' the new-entry branch reads pid back from there. AddPgid and EditPgid pass the current field
' values to the business layer, and pid_SelectedIndexChanged rebinds the menu and page lists.
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Belneren.Web.Business.AccessRight
Imports Belneren.Web.DBManager.iDataBase
Imports Belneren.Web.DataAccess
Imports Belneren.Web.DataAccess.iXmlProcess
Imports Belneren.Web.DataAccess.iXmlProvider
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.WebParts
Imports Belneren.Web.Utility.iMessage
Imports Belneren.Web.Utility.iFunctions
Imports Belneren.Web.Utility.iDateFunctions

Partial Public Class gen01Form
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Runs on every request: DataSchema and user rights are applied on postbacks too, while all
    ''' list binding and record loading happen only on the first load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strWhere As String = String.Empty
        Dim Where As String = String.Empty

        ' db_Query below passes btn.DataSchema as its schema name, so the schema must be set
        ' before the record is read.
        btn.DataSchema = "gen01Form"
        '获取权限按钮
        SetUserRight(btn)

        '绑定产品代码
        If Not IsPostBack Then
            ' Where is empty, so every approcess row is listed, ordered by porder.
            pid.DataBind(GetDataView("approcess", Where, "porder asc"), True)
            '添加属性
            setGridViewAttributes()
            '绑定账序
            Dim litem As New ListItem
            ' The ledger-order list gets exactly two fixed entries, "01" and "02", with their
            ' display texts taken from resource strings.
            litem.Text = GetString("GEN01Model_codepa01")
            litem.Value = "01"
            codeap.Items.Add(litem)
            litem = New ListItem
            litem.Text = GetString("GEN01Model_codepa02")
            litem.Value = "02"
            codeap.Items.Add(litem)

            Dim PidWhere As String = String.Empty
            pid.DataBind(GetDataView("approcess", PidWhere, "porder asc"), True, iItemType.ItemIsString)
            ' Any npg value other than "newload" loads an existing record, and that includes a
            ' request with no npg at all.
            If Not Request.QueryString("npg") = "newload" Then
                Dim drwCurr As DataRow, drw As DataRow
                ' db_Query fills the controls in panel1 from the query string and returns the
                ' current row; pid, pgid and codept are read from those controls afterwards.
                drwCurr = db_Query(panel1, btn.DataSchema, Request.QueryString)
                Dim groupRows() As DataRow
                Dim drws() As DataRow
                Try
                    ' The menu list depends on the selected pid. If binding it or assigning the
                    ' row's apmenucode throws, the exception is swallowed and loading continues.
                    apmenucode.DataBind(GetDataView("apmenu", "pid='" & SqlLiteral(pid.iValue) & "'", "porder asc"), True, iItemType.ItemIsString)
                    apmenucode.iValue = drwCurr("apmenucode")
                Catch ex As Exception

                End Try

                ' Collects "gid<>..." conditions for the special pages of this group, so that
                ' those pages are left out of the tab bar built below.
                Dim formPageGid As String = String.Empty '新增资料页面URL限制条件
                Dim ParentPage_NPG As String = String.Empty '母规格不允许增加 
                ParentPage_NPG = pgid.iValue
                ' codept decides which special pages are resolved and excluded. For example, "09"
                ' resolves g, f, bg and bf and excludes all four, while "19" resolves and excludes
                ' only g.
                Select Case codept.iValue
                    Case "01", "14"
                        Try
                            ' If GetGid throws, the error is swallowed and the gid controls keep
                            ' whatever value they had, which then goes into the exclusion filter.
                            g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                            f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                        Catch ex As Exception

                        End Try


                        ' With g_gid "A" and f_gid "B", this gives " gid<>'A' and gid<>'B'".
                        formPageGid = " gid<>'" & SqlLiteral(g_gid.iValue) & "' and gid<>'" & SqlLiteral(f_gid.iValue) & "'"
                    Case "19"
                        Try
                            g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                        Catch ex As Exception

                        End Try


                        formPageGid = " gid<>'" & SqlLiteral(g_gid.iValue) & "'"
                    Case "09", "11"
                        Try
                            g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                            f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                            bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")
                            bf_gid.iValue = ModularService.GetGid(pgid.iValue, "bf")
                        Catch ex As Exception

                        End Try

                        formPageGid = "gid<>'" & SqlLiteral(g_gid.iValue) & "' and gid<>'" & SqlLiteral(f_gid.iValue) & "'"
                        formPageGid = formPageGid & " and gid<>'" & SqlLiteral(bg_gid.iValue) & "' and gid<>'" & SqlLiteral(bf_gid.iValue) & "'"
                    Case "17", "20"
                        Try
                            g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                            f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                            bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")
                        Catch ex As Exception

                        End Try

                        formPageGid = "gid<>'" & SqlLiteral(g_gid.iValue) & "' and gid<>'" & SqlLiteral(f_gid.iValue) & "'"
                        formPageGid = formPageGid & " and gid<>'" & SqlLiteral(bg_gid.iValue) & "'"
                    Case "12"
                        Try
                            g_gid.iValue = ModularService.GetGid(pgid.iValue, "g")
                            f_gid.iValue = ModularService.GetGid(pgid.iValue, "f")
                            bg_gid.iValue = ModularService.GetGid(pgid.iValue, "bg")
                            bf_gid.iValue = ModularService.GetGid(pgid.iValue, "bf")
                        Catch ex As Exception

                        End Try

                        formPageGid = "gid<>'" & SqlLiteral(g_gid.iValue) & "' and gid<>'" & SqlLiteral(f_gid.iValue) & "'"
                        formPageGid = formPageGid & " and gid<>'" & SqlLiteral(bg_gid.iValue) & "' and gid<>'" & SqlLiteral(bf_gid.iValue) & "'"
                    Case "03"
                        ' Reads the apmodelg record keyed by pgid; if no record is found,
                        ' batch_gid keeps its current value.
                        drw = SelectSingleRecord("apmodelg", pgid.iValue)
                        If Not drw Is Nothing Then
                            batch_gid.iValue = drw("gid")
                        End If

                        formPageGid = " gid<>'" & SqlLiteral(batch_gid.iValue) & "'"
                    Case "04", "05", "08", "15", "22"
                        drw = SelectSingleRecord("apmodelg", pgid.iValue)

                        ' Unlike the "03" case, this also skips a record whose gid is DBNull.
                        If Not drw Is Nothing AndAlso Not IsDBNull(drw("gid")) Then
                            report_gid.iValue = drw("gid")
                        End If

                        formPageGid = " gid<>'" & SqlLiteral(report_gid.iValue) & "'"
                End Select

                ' Walks every group row of this pgid in gid order and skips rows with a null
                ' formtype. Because later rows overwrite earlier ones, the last matching row in
                ' gid order decides tbnamem.
                groupRows = SelectRecords("apmodelg", "pgid='" & SqlLiteral(pgid.iValue) & "'", "gid asc")
                For Each drw In groupRows
                    If Not IsDBNull(drw("formtype")) Then
                        ' A bg or bf page supplies the detail table name; the g page supplies the
                        ' main table name plus the server and database names; an f page or a "tj"
                        ' row supplies only the main table name.
                        If drw("gid") = bg_gid.iValue Or drw("gid") = bf_gid.iValue Then
                            If Not IsDBNull(drw("tbname")) Then
                                tbnames.iValue = drw("tbname")
                            End If
                        ElseIf drw("gid") = g_gid.iValue Then
                            If Not IsDBNull(drw("tbname")) Then
                                tbnamem.iValue = drw("tbname")
                            End If
                            If Not IsDBNull(drw("servername")) Then
                                g_userid.iValue = drw("servername")
                            End If
                            If Not IsDBNull(drw("dbname")) Then
                                g_compid.iValue = drw("dbname")
                            End If
                        ElseIf drw("gid") = f_gid.iValue Then
                            If Not IsDBNull(drw("tbname")) Then
                                tbnamem.iValue = drw("tbname")
                            End If
                        ElseIf drw("formtype") = "tj" AndAlso Not IsDBNull(drw("tbname")) Then
                            tbnamem.iValue = drw("tbname")
                        End If
                    End If
                Next

                ' Only when a detail table name was found does a startup script make the Tablebs
                ' and Tablebsa elements visible.
                If tbnames.iValue <> "" Then
                    strWhere = "<script language='javascript'>" & vbCrLf
                    strWhere += "document.getElementById('Tablebs').style.display='block';" & vbCrLf
                    strWhere += "document.getElementById('Tablebsa').style.display='block';" & vbCrLf
                    strWhere += "</script>" & vbCrLf
                    Me.Page.ClientScript.RegisterStartupScript(Me.GetType, "closed", strWhere)
                End If

                ' The new-entry branch restores pid from gen01_pid, so that branch depends on an
                ' earlier load in the same session.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                oPid.Value = pid.iValue
                ' Sets the client variable to empty here, while the new-entry branch sets it to
                ' 'newload'. Both use the key "seteb", but only one of the two branches runs per
                ' load.
                Me.Page.ClientScript.RegisterStartupScript(Me.GetType, "seteb", "ParentPage_NPG='';", True)

                ' The pgid condition always comes first. For example, pgid "P" with the exclusion
                ' " gid<>'A'" gives "pgid='P' and  gid<>'A'".
                If formPageGid = "" Then
                    formPageGid = "pgid='" & SqlLiteral(pgid.iValue) & "'"
                Else
                    formPageGid = "pgid='" & SqlLiteral(pgid.iValue) & "' and " & formPageGid
                End If

                'tabPage 合
                drws = SelectRecords("apmodelg", formPageGid)
                Dim j As Integer = 1
                Dim h As String = ""
                Dim n As String = ""
                ' Builds a comma-separated list of the tab gids, such as "A,B", which is stored in
                ' allGid.
                For Each drw In drws
                    If n = "" Then
                        n += drw("gid")
                    Else
                        n += "," + drw("gid")
                    End If
                    Dim cell As HtmlTableCell = New HtmlTableCell
                    Dim delcell As HtmlTableCell = New HtmlTableCell
                    Dim count As Integer = 0
                    ' count is read before each pair of inserts. The tab goes at count-1 and its
                    ' delete cell at count, so the bar's last original cell is always pushed to
                    ' the end. With one starting cell, the first row inserts at 0 and 1, and the
                    ' next at 2 and 3. The bar must already have at least one cell, because with
                    ' none the index -1 is out of range.
                    count = tabpagebar.Cells.Count
                    cell.Attributes.Add("class", "newTabin")
                    cell.InnerHtml = drw("gid")
                    cell.Attributes("dataSchema") = drw("gid")
                    tabpagebar.Cells.Insert(count - 1, cell)
                    delcell.Attributes.Add("class", "deleteTabin")
                    delcell.ID = "delete_" + drw("gid")
                    delcell.InnerHtml = "×"
                    delcell.Attributes("dataSchema") = "delete"
                    tabpagebar.Cells.Insert(count, delcell)
                    j = j + 1
                    cell.Dispose()
                    delcell.Dispose()
                Next
                allGid.iValue = n

                LoadData()
                QueryAction()
                ' For an existing record, the form type of each section is locked and cannot be
                ' changed.
                g_formtype.ReadOnly = True
                bg_formtype.ReadOnly = True
                f_formtype.ReadOnly = True
                bf_formtype.ReadOnly = True

                ' Parent-page lists offer the g/bg pages of this pgid, and form-page lists offer
                ' its f/bf pages, all ordered by gid.
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
                g_parentpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='f' or formtype='bf')"
                g_formpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)

                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
                f_parentpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
                bg_parentpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='f' or formtype='bf')"
                bg_formpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
                bf_parentpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)

                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
                new_parentpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='f' or formtype='bf')"
                new_formpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
                add_parentpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)
                strWhere = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='f' or formtype='bf')"
                add_formpage.DataBind(GetDataView("apmodelg", strWhere, "gid asc"), True)

                ' A form-type page labels the numeric field as fields per row, and any other type
                ' labels it as number on page. g_formtype also decides the bg label, and
                ' f_formtype also decides the bf label.
                If g_formtype.SelectedValue = "f" Or g_formtype.SelectedValue = "bf" Then
                    g_ILiteral12.Key = "GEN01MODELG_FIELDPERROW"
                    bg_ILiteral12.Key = "GEN01MODELG_FIELDPERROW"
                Else
                    g_ILiteral12.Key = "GEN01MODELG_NUMONPAGE"
                    bg_ILiteral12.Key = "GEN01MODELG_NUMONPAGE"
                End If

                If f_formtype.SelectedValue = "f" Or f_formtype.SelectedValue = "bf" Then
                    f_ILiteral12.Key = "GEN01MODELG_FIELDPERROW"
                    bf_ILiteral12.Key = "GEN01MODELG_FIELDPERROW"
                Else
                    f_ILiteral12.Key = "GEN01MODELG_NUMONPAGE"
                    bf_ILiteral12.Key = "GEN01MODELG_NUMONPAGE"
                End If

                ' An existing record hides tbnamemDia and shows ishow; the new-entry branch does
                ' the opposite.
                tbnamemDia.Visible = False
                ishow.Visible = True
            Else
                ' A new entry makes both table-name fields editable, shows both table dialogs and
                ' sets the date to today.
                tbnames.ReadOnly = False
                tbnamem.ReadOnly = False
                tbnamesDia.Visible = True
                tbnamemDia.Visible = True
                ishow.Visible = False
                ddate.iValue = Today()

                ' If the session holds no gen01_pid, SqlLiteral turns the missing value into an
                ' empty string, so the menu filter becomes pid=''.
                pid.iValue = Session("gen01_pid")

                apmenucode.DataBind(GetDataView("apmenu", "pid='" & SqlLiteral(pid.iValue) & "'", "porder asc"), True, iItemType.ItemIsString)

                Me.Page.ClientScript.RegisterStartupScript(Me.GetType, "seteb", "ParentPage_NPG='newload';", True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes the current control values to the business layer, with 0 as the final argument.
    ''' </summary>
    Private Sub AddPgid()
        Business.AddApmodeg.AddPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue, 0)
    End Sub

    Private Sub EditPgid()
        Business.AddApmodeg.EditPgid(pid.iValue, pgid.iValue, tbnamem.iValue, tbnames.iValue, codeap.iValue, codept.iValue)
    End Sub

    ''' <summary>
    ''' Only the menu list is filtered by the newly chosen pid. The page lists are filtered by pgid,
    ''' so they change only if pgid has changed.
    ''' </summary>
    Protected Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim Where As String = String.Empty
        apmenucode.DataBind(GetDataView("apmenu", "pid='" & SqlLiteral(pid.iValue) & "'", "porder asc"), True, iItemType.ItemIsString)
        Where = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
        g_parentpage.DataBind(GetDataView("apmodelg", Where, "gid asc"), True)
        Where = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='f' or formtype='bf')"
        g_formpage.DataBind(GetDataView("apmodelg", Where, "gid asc"), True)

        Where = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
        f_parentpage.DataBind(GetDataView("apmodelg", Where, "gid asc"), True)
        Where = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
        bg_parentpage.DataBind(GetDataView("apmodelg", Where, "gid asc"), True)
        Where = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='f' or formtype='bf')"
        bg_formpage.DataBind(GetDataView("apmodelg", Where, "gid asc"), True)
        Where = "pgid='" & SqlLiteral(pgid.iValue) & "' and (formtype='g' or formtype='bg')"
        bf_parentpage.DataBind(GetDataView("apmodelg", Where, "gid asc"), True)

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example, a'b
    ''' becomes a''b. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function
End Class
