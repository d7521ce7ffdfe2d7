' Shows the rows of the aptbl table in a paged grid, filtered by the selected process in the pid
' list and by a substring of tbid, and exports that grid on request. Every grid query is built by
' string concatenation around hpstr, which Page_Load sets for the current database type before any
' postback handler runs. The Import button brings aptbl in line with the database's table list.
' The print buttons build a report table that is bound to TableRP and then exported;
' TableRP_ItemDataBound fills a nested repeater with each table's column details.
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls

Partial Public Class bas010197g
    Inherits System.Web.UI.Page
    Public SysStatus As Boolean = True
    ''' <summary>
    ''' A SELECT-list fragment that yields a column named hpstr holding "tbid=" followed by the
    ''' row's tbid. It is set again on every request because page fields do not survive postbacks.
    ''' </summary>
    Public hpstr As String

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each database joins strings differently: + on SQL Server, concat() on MySQL, and || on
        ' Oracle and PostgreSQL. Unknown types fall back to the SQL Server form.
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer
                hpstr = "'tbid='+tbid AS hpstr"
            Case DbSelector.DBType.MySQL
                hpstr = "concat('tbid=',tbid) as hpstr"
            Case DbSelector.DBType.Oracle, DbSelector.DBType.PgSql
                hpstr = "'tbid='||tbid AS hpstr"
            Case Else
                hpstr = "'tbid='+tbid AS hpstr"
        End Select

        ' Header texts, user rights and the dropdown items are set only on the first request. On
        ' postbacks the controls keep them through view state.
        If IsPostBack = False Then
            Grid1.Attributes("bordercolor") = "#666666"
            Grid1.Columns(1).HeaderText = iMessage.GetString("bas010197_tbid")
            Grid1.Columns(2).HeaderText = iMessage.GetString("bas010197_tbname")
            Grid1.Columns(3).HeaderText = iMessage.GetString("GEN01MODELG_PID")
            btn.DataSchema = "bas010197g"
            AccessRight.SetUserRight(btn)
            pid.DataBind(iXmlProvider.GetDataView("approcess", "", "porder asc"), True)
        End If
    End Sub

    ''' <summary>
    ''' Reruns the current filter from page 0. It exports only when the grid bound at least one row.
    ''' The export reads the DataView back from Grid1.DataSource, so BindGrid must have run earlier
    ''' in this same request.
    ''' </summary>
    Private Sub ExportAction()
        Dim sqlstr As String
        ' An empty selected value means no process is chosen, so only the tbid substring filters.
        ' A value adds an exact pid match; every handler below repeats this same choice.
        If pid.SelectedItem.Value = "" Then
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where tbid like '%" & SqlText(Tbid.iValue) & "%'"
        Else
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where pid='" & SqlText(pid.SelectedItem.Value) & "' and tbid like '%" & SqlText(Tbid.iValue) & "%'"
        End If
        Grid1.CurrentPageIndex = 0
        BindGrid(sqlstr)
        If Grid1.Items.Count > 0 Then
            ExportData.ExportGridToData(CType(Grid1.DataSource, DataView), Grid1, "")
        End If

    End Sub

    ''' <summary>
    ''' Whatever query it is given, the rows are sorted in memory by pid and then tbid before
    ''' binding, and the connection is released afterwards. Clearing dv does not affect the grid,
    ''' which still holds its own reference.
    ''' </summary>
    Private Sub BindGrid(ByVal sqlstr As String)
        Dim db As BaseDataProvider = DbSelector.GetDbClass()
        Dim dv As DataView = db.GetDataView(sqlstr)
        dv.Sort = "pid ,tbid"
        Grid1.DataSource = dv
        Grid1.DataBind()
        dv = Nothing
        db.Disconnect()
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim sqlstr As String
        ' The page index goes back to 0 because the old index may lie beyond the last page of the
        ' newly filtered result.
        Grid1.CurrentPageIndex = 0
        If pid.SelectedItem.Value = "" Then
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where tbid like '%" & SqlText(Tbid.iValue) & "%'"
        Else
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where pid='" & SqlText(pid.SelectedItem.Value) & "' and tbid like '%" & SqlText(Tbid.iValue) & "%'"
        End If
        BindGrid(sqlstr)
    End Sub

    ''' <summary>
    ''' Grid rows are not kept between requests, so a page change runs the query again.
    ''' CurrentPageIndex is set first so that the bind shows the requested page.
    ''' </summary>
    Private Sub Grid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        Dim sqlstr As String
        Grid1.CurrentPageIndex = e.NewPageIndex
        If pid.SelectedItem.Value = "" Then
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where tbid like '%" & SqlText(Tbid.iValue) & "%'"
        Else
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where pid='" & SqlText(pid.SelectedItem.Value) & "' and tbid like '%" & SqlText(Tbid.iValue) & "%'"
        End If
        BindGrid(sqlstr)
    End Sub

    Private Sub PrintSelectBtn_Click(sender As Object, e As EventArgs) Handles PrintSelectBtn.Click
        ' True limits the report to the records named in the delrecord request value; PrintAllBtn
        ' passes nothing and so reports every aptbl row.
        QueryAction(True)
    End Sub

    Private Sub PrintAllBtn_Click(sender As Object, e As EventArgs) Handles PrintAllBtn.Click
        QueryAction()
    End Sub

    ''' <summary>
    ''' Builds an in-memory table with one row per aptbl record, adding each record's process name
    ''' and its pgid list. It binds the table to TableRP, whose ItemDataBound loads column details
    ''' per row, and exports the result.
    ''' </summary>
    Private Sub QueryAction(Optional isSelect As Boolean = False)
        Dim dt As New DataTable("tbid_Name")

        Dim Dc As DataColumn

        Dc = New DataColumn("Title", Type.GetType("System.String"))
        dt.Columns.Add(Dc)

        Dc = New DataColumn("tbid", Type.GetType("System.String"))
        dt.Columns.Add(Dc)

        Dc = New DataColumn("tbname", Type.GetType("System.String"))
        dt.Columns.Add(Dc)

        Dc = New DataColumn("pid", Type.GetType("System.String"))
        dt.Columns.Add(Dc)

        Dc = New DataColumn("pname", Type.GetType("System.String"))
        dt.Columns.Add(Dc)

        Dc = New DataColumn("tbkey", Type.GetType("System.String"))
        dt.Columns.Add(Dc)

        Dc = New DataColumn("pgids", Type.GetType("System.String"))
        dt.Columns.Add(Dc)

        Dim ds As DataTable
        Dim delrecord As String = ""
        If isSelect = True Then
            delrecord = Request("delrecord")
            ' delrecord must be comma-separated name=value pairs. Anything else is discarded,
            ' which leaves the query without a WHERE clause.
            If Not delrecord = "" AndAlso Not Regex.IsMatch(delrecord, "^\w+=[^,=]*(,\w+=[^,=]*)*$") Then
                delrecord = ""
            End If
            ' Quotes are doubled before the replacements below add their own, so the added quotes
            ' are not doubled. Example: "tbid=A,tbid=B" becomes "tbid='A,tbid='B", then "tbid='A'
            ' or tbid='B", and finally "where tbid='A' or tbid='B'".
            delrecord = SqlText(delrecord)
            delrecord = Replace(delrecord, "=", "='")
            delrecord = Replace(delrecord, ",", "' or ")
            If Not delrecord = "" Then
                delrecord = "where " & delrecord & "'"
            End If
        End If
        Dim str As String
        ' NULL tbname and pid are turned into empty strings with each database's own null
        ' function. Without this, assigning DBNull to the String variables below would throw.
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer
                str = "Select tbid,isnull(tbname,'') as tbname,isnull(pid,'') as pid from aptbl " & delrecord
            Case DbSelector.DBType.MySQL
                str = "Select tbid,ifnull(tbname,'') as tbname,ifnull(pid,'') as pid from aptbl " & delrecord
            Case DbSelector.DBType.Oracle
                str = "Select tbid,NVL(tbname,'') as tbname,NVL(pid,'') as pid from aptbl " & delrecord
            Case DbSelector.DBType.PgSql
                str = "Select tbid,coalesce(tbname,'') as tbname,coalesce(pid,'') as pid from aptbl " & delrecord
            Case Else
                str = "Select tbid,isnull(tbname,'') as tbname,isnull(pid,'') as pid from aptbl " & delrecord
        End Select
        str = str & " order by pid,tbid"
        ds = DbSelector.GetDbClass().GetDataTable(str)

        Dim Row As DataRow
        Dim tableId As String
        Dim tbname As String
        Dim pid As String
        Dim pname As String
        Dim tbkey As String
        For Each fr As DataRow In ds.Rows
            tableId = fr("tbid")
            tbname = fr("tbname")
            pid = fr("pid")
            ' If the process record cannot be found or read, the name is left empty and the report
            ' carries on.
            Try
                Dim mrow As DataRow = iXmlProvider.SelectSingleRecord("approcess", pid)
                pname = iMessage.GetTitle(mrow("titlekey"), CType(mrow("name"), String))
                mrow = Nothing
            Catch ex As Exception
                pname = ""

            End Try
            ' tbkey is never filled here, so every report row carries an empty value.
            tbkey = ""
            Dim pgids As String = ""
            Dim n As Integer = 1
            ' Collects the distinct pgid values of apmodelg records whose tbname equals this
            ' table, each followed by a comma, with "<br />" after every third one. For ids A, B,
            ' A, C, D the result is "A,B,C,<br />D,".
            For Each lr As DataRow In iXmlProvider.SelectRecords("apmodelg", "tbname='" & tableId & "'")
                ' Line breaks are removed and a leading comma is added so that every id, including
                ' the first, can be found as ",id,". For example, ",A,B," contains ",B," but not
                ' ",C,".
                If Not ("," & Replace(pgids, "<br />", "")).IndexOf("," & lr("pgid") & ",") > -1 Then
                    pgids += lr("pgid") + ","
                    If n Mod 3 = 0 Then
                        pgids += "<br />"
                    End If
                    n = n + 1
                End If
            Next
            Row = dt.NewRow
            ' Every row carries the same localized title, so each repeater item can show it.
            Row("Title") = iMessage.GetString("MainMenu_Title")
            Row("tbid") = tableId
            Row("tbname") = tbname
            Row("pid") = pid
            Row("pname") = pname
            Row("tbkey") = tbkey
            Row("pgids") = pgids
            dt.Rows.Add(Row)
        Next
        TableRP.DataSource = dt
        TableRP.DataBind()
        dt.Dispose()

        If TableRP.Items.Count > 0 Then
            ExportData.ExportToData(TableRP, "Table")
        End If
    End Sub

    ''' <summary>
    ''' Runs once for each bound TableRP item. It queries the column metadata of the table named by
    ''' the row's tbid and binds it to the item's nested tableCol repeater.
    ''' </summary>
    Private Sub TableRP_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles TableRP.ItemDataBound
        Dim list As Repeater = CType(e.Item.FindControl("tableCol"), Repeater)
        Dim sql As String
        Dim dv As DataView
        Dim strHTML As String
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer
                sql = "Select * from dbo.fn_apcol('" & e.Item.DataItem("tbid") & "')"
            Case DbSelector.DBType.MySQL
                ' MySQL reads information_schema directly. Flags come back as '1'/'0' strings, an
                ' empty column comment falls back to the column name, and fields MySQL does not
                ' supply are given constant values.
                strHTML = "select TABLE_NAME as tbid,COLUMN_NAME as fid,"
                strHTML += "case when column_comment='' then column_name else column_comment end as fname,"
                strHTML += "DATA_TYPE as ftype,CHARACTER_MAXIMUM_LENGTH as flength,"
                strHTML += "case when IS_NULLABLE='YES' then '1' else '0' end as fnull,"
                strHTML += "case when COLUMN_KEY='PRI' then '1' else '0' end as fkeys,"
                strHTML += "'' as fudtype,'0' as iscompute,COLUMN_DEFAULT AS defaultval,"
                strHTML += "'' as computerule,"
                strHTML += "case when EXTRA='auto_increment' then '1' else '0' end as isidentity,"
                strHTML += "'1' as seed,'1' as incremental,'' as checkrule"
                sql = strHTML & " from information_schema.COLUMNS where table_name='" & e.Item.DataItem("tbid") & "'"
            Case DbSelector.DBType.PgSql
                ' A PostgreSQL function that returns untyped records needs a column definition
                ' list in its AS clause.
                sql = "select * from fn_apcol('" & e.Item.DataItem("tbid") & "') "
                sql += "as (tbid varchar,fid varchar,fname varchar,ftype varchar,flength varchar,"
                sql += "fnull varchar,fkeys varchar,fudtype varchar,iscompute varchar,defaultval varchar,"
                sql += "isidentity varchar,seed int,incremental int,chkrule varchar)"
            Case DbSelector.DBType.Oracle

            Case Else
                sql = "Select * from dbo.fn_apcol('" & e.Item.DataItem("tbid") & "')"
        End Select
        dv = DbSelector.GetDbClass().GetDataView(sql)
        list.DataSource = dv
        list.DataBind()
        dv.Dispose()
    End Sub

    ''' <summary>
    ''' Adds an aptbl row, with an empty pid and tbname equal to the table name, for each database
    ''' table not yet listed. It deletes rows whose table no longer exists. Both statements go to a
    ''' single RunSqlTransaction call, and the grid is then rebound from page 0 without the tbid
    ''' filter.
    ''' </summary>
    Private Sub ImportBtn_Click(sender As Object, e As EventArgs) Handles ImportBtn.Click
        Dim db As BaseDataProvider = DbSelector.GetDbClass()
        ' information_schema covers every schema on a MySQL server, so the current database name
        ' limits the queries to this database's tables.
        Dim dbname As String = db.GetConnection().Database
        Dim sql As String
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer
                ' xtype='U' keeps only user tables, and dtproperties is excluded by name.
                sql = "Insert into aptbl(pid,tbid,tbname) select '',name,name from sysobjects where xtype='U' and name<>'dtproperties' and name not in(select tbid from aptbl);"
                sql = sql & "delete from aptbl where tbid not in(select name from sysobjects)"
            Case DbSelector.DBType.MySQL
                sql = "Insert into aptbl(pid,tbid,tbname) select '',TABLE_NAME,TABLE_NAME from information_schema.tables "
                sql = sql & "where TABLE_SCHEMA='" & dbname & "' and TABLE_NAME not in(select tbid from aptbl);"
                sql = sql & "delete from aptbl where tbid not in(select TABLE_NAME from information_schema.tables where TABLE_SCHEMA='" & dbname & "')"
            Case DbSelector.DBType.Oracle

            Case DbSelector.DBType.PgSql
                ' Only tables in the public schema are considered.
                sql = "Insert into aptbl(pid,tbid,tbname) select '',tablename,tablename from pg_tables where schemaname='public' and tablename not in(select tbid from aptbl);"
                sql = sql & "delete from aptbl where tbid not in(select tablename from pg_tables where schemaname='public')"
            Case Else
                sql = "Insert into aptbl(pid,tbid,tbname) select '',name,name from sysobjects where xtype='U' and name<>'dtproperties' and name not in(select tbid from aptbl);"
                sql = sql & "delete from aptbl where tbid not in(select name from sysobjects)"
        End Select
        db.RunSqlTransaction(sql)
        db.Disconnect()
        Dim sqlstr As String
        Grid1.CurrentPageIndex = 0
        If pid.SelectedItem.Value = "" Then
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl"
        Else
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where pid='" & SqlText(pid.SelectedItem.Value) & "'"
        End If
        BindGrid(sqlstr)
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Dim sql As String
        ' One filter query is built for all three actions. Query and ConfirmDel use it, while
        ' ExportAction builds its own identical query.
        If pid.SelectedItem.Value = "" Then
            sql = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where tbid like '%" & SqlText(Tbid.iValue) & "%'"
        Else
            sql = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where pid='" & SqlText(pid.SelectedItem.Value) & "' and tbid like '%" & SqlText(Tbid.iValue) & "%'"
        End If
        If btn.ButtonID = iButtonID.Query Then
            Grid1.CurrentPageIndex = 0
            BindGrid(sql)
        End If
        If btn.ButtonID = iButtonID.ConfirmDel Then
            btn.DeleteAction(Grid1, sql)
        End If
        If btn.ButtonID = iButtonID.ExportExcel Then
            ExportAction()
        End If
    End Sub

    Private Sub Grid1_SearchData(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.SearchData
        Dim sqlstr As String
        ' Unlike the other handlers, this one does not reset the page index, so the grid stays on
        ' its current page.
        If pid.SelectedItem.Value = "" Then
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where tbid like '%" & SqlText(Tbid.iValue) & "%'"
        Else
            sqlstr = "select tbid," & hpstr & ",tbname,pkey,pid from aptbl where pid='" & SqlText(pid.SelectedItem.Value) & "' and tbid like '%" & SqlText(Tbid.iValue) & "%'"
        End If
        BindGrid(sqlstr)
    End Sub
End Class
