' Lets a user choose which columns of a database table become stored fields of a model group. On
' first load the group id from the query string yields the parent ids and the table name, which
' page controls keep across postbacks. BindDropDownField lists the table's unsaved columns and the
' group's saved fields, while apfieldSave applies deletions and the selection, registers a closing
' or alert script, then rebinds both lists.
Imports Belneren.Web.DataAccess
Imports System.Data
Imports System.Web.UI.WebControls

Partial Class gen01SelectFields
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' Each later value is looked up from the one before it (gid, then pgid, then pid), so
            ' these lines must run in this order.
            gid.iValue = Request.QueryString("gid")
            pgid.iValue = ModularService.GetPgid(gid.iValue)
            pid.iValue = ModularService.GetPid(pgid.iValue)
            tbname.iValue = Trim(ModularService.GetTableName(gid.iValue))
            BindDropDownField()
        End If
    End Sub
    ''' <summary>
    ''' 绑定数据源到下拉框
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BindDropDownField()
        fid.Items.Clear()
        fid2.Items.Clear()
        Dim Main As BaseDataProvider = DbSelector.GetDbClass()
        Dim dr As DataRow
        Dim dtclm As DataTable
        Dim dtText As DataTable
        Dim sqlText As String
        Select Case DbSelector.DataBaseType
            ' Each branch returns the column id and a display text label(id), where the label
            ' falls back to the id; a column price with comment Cost shows Cost(price). Single
            ' quotes in the table name are doubled so it fits inside the SQL literal.
            Case DbSelector.DBType.SQLServer
                sqlText = "Select f.fid,isnull(f.fname,f.fid)+'('+f.fid+')' as fname from fn_apcol('" & Replace(tbname.iValue, "'", "''") & "') f "
            Case DbSelector.DBType.MySQL
                sqlText = "select column_name as fid,concat(case when column_comment='' then column_name else column_comment end,'(',column_name,')') as fname "
                ' MySQL also treats backslash as an escape inside string literals, so backslashes
                ' are doubled before quotes are.
                sqlText = sqlText & " from information_schema.COLUMNS where table_name='" & Replace(Replace(tbname.iValue, "\", "\\"), "'", "''") & "'"
            Case DbSelector.DBType.PgSql
                sqlText = "select fid,coalesce(fname,fid) || '(' || fid || ')' as fname"
                sqlText = sqlText & " from fn_apcol('" & Replace(tbname.iValue, "'", "''") & "') "
                ' PostgreSQL needs this column definition list to select from a function returning
                ' untyped records; only fid and fname are read.
                sqlText &= "as (tbid varchar,fid varchar,fname varchar,ftype varchar,flength varchar,"
                sqlText &= "fnull varchar,fkeys varchar,fudtype varchar,iscompute varchar,defaultval varchar,"
                sqlText &= "isidentity varchar,seed int,incremental int,chkrule varchar)"
        End Select

        Try
            dtText = Main.GetDataTable(sqlText)
            SaveBtn.Enabled = True
        Catch ex As Exception
            ' If the column query fails, both lists stay empty after the clears above, so saving is
            ' disabled until the columns load.
            SaveBtn.Enabled = False
            Page.ClientScript.RegisterStartupScript(Me.GetType, "bindscript", "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(ex.Message) & "');", True)
            Return
        End Try

        dtclm = New DataTable
        dtclm.Columns.Add(New DataColumn("fid", GetType(String)))
        dtclm.Columns.Add(New DataColumn("fname", GetType(String)))
        ' Saved fields of the group, excluding code type 06, in porder order; when this is Nothing
        ' every table column is offered.
        Dim dv As DataView = iXmlProvider.GetDataView("apfield", "gid='" & Replace(gid.iValue, "'", "''") & "' and codeft<>'06'", "porder asc")
        If dv IsNot Nothing Then
            Dim key(1) As Object
            For Each dr1 As DataRow In dtText.Rows
                key(0) = dr1(0)
                key(1) = gid.iValue
                ' A column is offered only if no apfield record exists under the key (column id,
                ' gid), so a saved field never appears in both lists.
                If iXmlProvider.SelectSingleRecord("apfield", key) Is Nothing Then
                    dr = dtclm.NewRow()
                    dr(0) = dr1(0)
                    dr(1) = dr1(1)
                    dtclm.Rows.Add(dr)
                End If
            Next
        Else
            For Each dr3 As DataRow In dtText.Rows
                dr = dtclm.NewRow()
                dr(0) = dr3(0)
                dr(1) = dr3(1)
                dtclm.Rows.Add(dr)
            Next
        End If

        fid.DataSource = New DataView(dtclm)
        fid.DataBind()
        fid.SelectedIndex = -1
        If dv Is Nothing Then
            fid2.Items.Clear()
        Else
            fid2.DataSource = dv
            fid2.DataBind()
            fid2.SelectedIndex = -1
            For Each li As ListItem In fid2.Items
                ' Saved entries then read label(id), matching the available list.
                li.Text = li.Text & "(" & li.Value & ")"
            Next
        End If
    End Sub

    Private Sub SaveBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        apfieldSave()
    End Sub

    ''' <summary>
    ''' 保存数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub apfieldSave()
        Dim re As String = Nothing
        ' DeletedID carries a comma-separated list of field ids removed on the client, each
        ' deleted by the same (id, gid) key.
        If DeletedID.Value.Trim <> "" Then
            Dim tem() As String = Split(DeletedID.Value, ",")
            Dim key(1) As Object
            For Each sid As String In tem
                key(0) = sid
                key(1) = gid.iValue
                iXmlProvider.DeleteRecord("apfield", key)
            Next
        End If
        ' Errors from finding the group row or setting tbname are swallowed, so the field save
        ' below still runs.
        Try
            Dim dr As DataRow = iXmlProvider.SelectSingleRecord("apmodelg", gid.iValue)
            dr("tbname") = tbname.iValue
        Catch ex As Exception
        End Try

        ' An empty selection removes every field of the group instead of calling the business
        ' save.
        If selectedValue.Value.Trim = "" Then
            iXmlProvider.DeleteRecords("apfield", "gid='" & Replace(gid.iValue, "'", "''") & "'")
        Else
            re = Belneren.Web.Gen.Business.AddApmodeg.apfieldSaveSel(pid.iValue, pgid.iValue, gid.iValue, tbname.iValue, selectedValue.Value.Split(","c), "0")
        End If
        Dim scriptText As String
        scriptText = ""
        ' re stays Nothing on the delete-all path, and VB compares Nothing equal to an empty
        ' string, so that path also closes the dialog with the table name.
        If re <> "" Then
            scriptText = "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(re) & "');"
        Else
            scriptText = "  CloseAndReturnValue('" & System.Web.HttpUtility.JavaScriptStringEncode(tbname.iValue) & "');" & vbCrLf
        End If

        Page.ClientScript.RegisterStartupScript(Me.GetType, "errscript", scriptText, True)

        ' Rebinding moves newly saved columns from the available list into the saved list.
        BindDropDownField()
    End Sub

    Private Sub tbname_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbname.TextChanged
        ' A new table name rebuilds both lists from that table's columns.
        BindDropDownField()
    End Sub
End Class
