' Edits the column descriptions of the table named by the tbid query-string value. QueryAction
' builds a column-listing query for the configured database engine and binds it to Grid1.
' SaveAction reads the edited names back from the grid and writes them as column comments in one
' SQL transaction. A toolbar click runs the toolbar's default action first, then SaveAction for
' Save, and then always queries again so the grid reflects what is stored.
Imports System
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Partial Class bas010197f
    Inherits System.Web.UI.Page

    Protected Sub page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set on every request, postbacks included, because the toolbar click handler relies on
        ' it.
        btn.DataContainer = Panel1
        Me.Grid1.Attributes("bordercolor") = "#666666"
        If Not Me.IsPostBack Then
            btn.DataSchema = "bas010197f"
            btn.UserID = Belneren.Web.Business.Business.Userid
            Belneren.Web.Business.AccessRight.SetUserRight(btn)
            pid.DataBind(Belneren.Web.DataAccess.iXmlProvider.GetDataView("approcess", "", "porder asc"), True)          'True表示第一项为空选项
            ' A newload value in npg skips the first query, so the page opens with an empty grid
            ' until a toolbar click.
            If Request.QueryString("npg") <> "newload" Then            'PAGE非第一次载入时执行
                btn.QueryAction()
                Me.QueryAction()
            End If

        End If


    End Sub


    '功能按钮事件/方法定义
    Private Sub QueryAction()
        Dim sql As String = ""
        ' Doubling single quotes keeps the table name inside a single SQL string literal in every
        ' query form below.
        Dim tbidText As String = Replace(Request.QueryString("tbid"), "'", "''")
        ' Every branch adds hpstr, a per-column query string such as tbid=orders&fid=id. SQL
        ' Server and unknown engines read from fn_apcol, and MySQL reads information_schema
        ' directly.
        Select Case DataAccess.DbSelector.DataBaseType
            Case DataAccess.DbSelector.DBType.SQLServer
                sql = "select f.*,'tbid='+f.tbid +'&'+ 'fid=' + f.fid as hpstr"
                sql += " from fn_apcol('" + tbidText + "') f "
            Case DataAccess.DbSelector.DBType.MySql
                sql = "select TABLE_NAME as tbid,COLUMN_NAME as fid,"
                ' For MySQL the columns are mapped here. An empty comment falls back to the column
                ' name, YES nullability and a PRI key each become '1', auto_increment sets
                ' isidentity, and seed and increment are fixed at 1.
                sql += "case when column_comment='' then column_name else column_comment end as fname,"
                sql += "DATA_TYPE as ftype,CHARACTER_MAXIMUM_LENGTH as flength,"
                sql += "case when IS_NULLABLE='YES' then '1' else '0' end as fnull,"
                sql += "case when COLUMN_KEY='PRI' then '1' else '0' end as fkeys,"
                sql += "'' as fudtype,'0' as iscompute,COLUMN_DEFAULT AS defaultval,"
                sql += "'' as computerule,"
                sql += "case when EXTRA='auto_increment' then '1' else '0' end as isidentity,"
                sql += "'1' as seed,'1' as incremental,'' as checkrule,concat('tbid=',TABLE_NAME,'&','fid=',COLUMN_NAME) as hpstr"
                sql += " from information_schema.COLUMNS where table_name='" + tbidText + "'"
            Case DataAccess.DbSelector.DBType.PgSql
                sql = "select *,'tbid='||tbid||'&'||'fid='||fid as hpstr"
                sql += " from fn_apcol('" + tbidText + "') "
                ' PostgreSQL needs a column definition list to call a function that returns
                ' records of undeclared shape, so the output columns and their types are given
                ' here.
                sql += "as (tbid varchar,fid varchar,fname varchar,ftype varchar,flength varchar,"
                sql += "fnull varchar,fkeys varchar,fudtype varchar,iscompute varchar,defaultval varchar,"
                sql += "isidentity varchar,seed int,incremental int,chkrule varchar)"
            Case Else
                sql = "select f.*,'tbid='+f.tbid +'&'+ 'fid=' + f.fid as hpstr"
                sql += " from fn_apcol('" + tbidText + "') f "
        End Select
        Me.Grid1.BindGrid(sql)
    End Sub

    Private Sub SaveAction()
        Dim strFieldsID As String = ""
        Dim strFieldsName As String = ""
        Dim strFieldsType As String = ""
        Dim strSql As String = ""
        Dim tbid As String = Request.QueryString("tbid")
        Dim tbidText As String = Replace(tbid, "'", "''")

        Dim drg As DataGridItem
        For Each drg In Grid1.Items

            ' Empty grid cells render as &nbsp;, which is stripped so that an empty cell compares
            ' equal to "".
            strFieldsID = drg.Cells(1).Text.Trim
            strFieldsID = strFieldsID.Replace("&nbsp;", "")

            ' The text of cell 11 chooses between updating and adding the SQL Server description.
            ' Non-empty means update.
            strFieldsType = drg.Cells(11).Text.Trim
            strFieldsType = strFieldsType.Replace("&nbsp;", "")

            ' The edited description comes from the fname text box in the row.
            strFieldsName = CType(drg.FindControl("fname"), iTextBox).iValue.Trim
            ' Rows with no column ID or an empty description are skipped, so clearing a
            ' description in the grid leaves the stored one unchanged.
            If strFieldsID <> "" And strFieldsName <> "" Then
                Select Case Belneren.Web.DataAccess.DbSelector.DataBaseType
                    Case DataAccess.DbSelector.DBType.SQLServer
                        ' sp_updateextendedproperty fails if MS_Description is not set yet, and
                        ' sp_addextendedproperty fails if it already is. That is why cell 11 picks
                        ' the procedure. The schema is fixed to dbo.
                        If strFieldsType <> "" Then
                            strSql += "exec sp_updateextendedproperty  N'MS_Description', N'" + strFieldsName.Replace("'", "''") + "', N'user', N'dbo', N'table', N'" + tbidText + "', N'column', N'" + strFieldsID.Replace("'", "''") + "';"
                        Else
                            If strFieldsName <> "" Then
                                strSql += "exec sp_addextendedproperty  N'MS_Description', N'" + strFieldsName.Replace("'", "''") + "', N'user', N'dbo', N'table', N'" + tbidText + "', N'column', N'" + strFieldsID.Replace("'", "''") + "';"
                            End If
                        End If
                    ' MySQL and unknown engines add no statement, so a save on them runs no SQL.
                    Case DataAccess.DbSelector.DBType.MySql

                    Case DataAccess.DbSelector.DBType.PgSql
                        ' The raw tbid is used instead of tbidText, because identifiers are quoted
                        ' by doubling double quotes, not single ones. Both the table and column
                        ' names end up lower-cased.
                        strSql += "COMMENT ON COLUMN " + QuotePgName(tbid) + "." + QuotePgIdent(strFieldsID) + " IS '" + strFieldsName.Replace("'", "''") + "';"
                    Case Else

                End Select
            End If
        Next

        ' All statements run as one batch in a single transaction. An error is written into the
        ' response and ends the save, but the caller still queries again afterwards.
        If Not String.IsNullOrEmpty(strSql) Then
            Dim dp As DataAccess.BaseDataProvider = DataAccess.DbSelector.GetDbClass()
            Try 'Execute Sql
                dp.RunSqlTransaction(strSql)
            Catch ex As Exception
                Response.Write(ex.Message)
                Exit Sub
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Lower-cases one identifier, doubles any embedded double quote and wraps the result in double
    ''' quotes. For example, My"Col becomes "my""col". Nothing becomes "".
    ''' </summary>
    Private Shared Function QuotePgIdent(ByVal name As String) As String
        If name Is Nothing Then name = ""
        Return """" & name.ToLowerInvariant().Replace("""", """""") & """"
    End Function

    Private Shared Function QuotePgName(ByVal name As String) As String
        If name Is Nothing Then name = ""
        ' Each dot-separated part is quoted separately, so public.Orders becomes
        ' "public"."orders".
        Dim parts As String() = name.Split("."c)
        For i As Integer = 0 To parts.Length - 1
            parts(i) = QuotePgIdent(parts(i))
        Next
        Return String.Join(".", parts)
    End Function


    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        btn.BtnClick()                          '默认的保存/增加/编辑/删除/查询的自定动作
        ' Only Save adds the custom save step. Every button, Save included, is followed by a fresh
        ' query.
        Select Case btn.ButtonID
            Case iButtonID.Save
                SaveAction()                        '如果用户定义了保存事件则在这里执行
        End Select
        QueryAction()                               '执行查询
    End Sub


End Class
