Imports System.Data
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
''' <summary>
''' Lets the user search user tables of the current database by name and picks the query text to
''' match the configured database type.
''' </summary>
Public Class selectTableName
    Inherits System.Web.UI.Page
 
    ''' <summary>
    ''' On first load the search text comes from the request, and matching table names are bound to
    ''' the tableName list.
    ''' </summary>
    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.Load
        If IsPostBack = False Then
            queryName.iValue = Request("queryName")
            ' The connection's database name is used only as the schema filter in the MySQL query.
            Dim bp As BaseDataProvider = DbSelector.GetDbClass
            Dim dbstr As String = bp.GetConnection.Database
            ' Doubling quotes keeps the text inside the SQL literal, but % and _ are not escaped,
            ' so "a_b" also matches "axb".
            Dim qname As String = Replace(queryName.iValue, "'", "''")

            Dim sql As String
            ' Each dialect returns the table name as both tname and tid; the MySQL query adds a
            ' leading empty column, Oracle gets an empty statement, and unknown types fall back to
            ' the SQL Server form.
            Select Case DbSelector.DataBaseType
                Case DbSelector.DBType.SQLServer
                    ' xtype 'u' restricts SysObjects to user tables.
                    sql = "select name as tname,name as tid from SysObjects where xtype='u' and name like '%" & qname & "%' order by name"
                Case DbSelector.DBType.mysql
                    sql = "select '',TABLE_NAME as tname,TABLE_NAME  as tid from information_schema.tables where TABLE_SCHEMA='" & dbstr & "' and TABLE_NAME like '%" & qname & "%' order by TABLE_NAME"
                Case DbSelector.DBType.oracle
                    sql = ""
                Case DbSelector.DBType.pgsql
                    ' Only tables in the public schema are listed.
                    sql = "select tablename as tname,tablename as tid from pg_tables where schemaname='public' and tablename like '%" & qname & "%' order by tablename"
                Case Else
                    sql = "select name as tname,name as tid from SysObjects where xtype='u' and name like '%" & qname & "%' order by name"
            End Select
            tableName.DataBind(sql, False, iItemType.ItemIsString, "")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the same query as Page_Load whenever the search text changes, so both Select Case
    ''' blocks must be kept identical.
    ''' </summary>
    Private Sub queryName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles queryName.TextChanged
        Dim bp As BaseDataProvider = DbSelector.GetDbClass
        Dim dbstr As String = bp.GetConnection.Database
        Dim qname As String = Replace(queryName.iValue, "'", "''")

        Dim sql As String
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer
                sql = "select name as tname,name as tid from SysObjects where xtype='u' and name like '%" & qname & "%' order by name"
            Case DbSelector.DBType.mysql
                sql = "select '',TABLE_NAME as tname,TABLE_NAME  as tid from information_schema.tables where TABLE_SCHEMA='" & dbstr & "' and TABLE_NAME like '%" & qname & "%' order by TABLE_NAME"
            Case DbSelector.DBType.oracle
                sql = ""
            Case DbSelector.DBType.pgsql
                sql = "select tablename as tname,tablename as tid from pg_tables where schemaname='public' and tablename like '%" & qname & "%' order by tablename"
            Case Else
                sql = "select name as tname,name as tid from SysObjects where xtype='u' and name like '%" & qname & "%' order by name"
        End Select
        tableName.DataBind(sql, False, iItemType.ItemIsString, "")
    End Sub
End Class
