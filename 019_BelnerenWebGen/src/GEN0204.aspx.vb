' Shows table definitions from aptbl in a paged grid, optionally limited to the process chosen in
' a dropdown. The dropdown change, grid paging and the toolbar Query button each build the same
' SELECT, adjusted to the configured database's string-concatenation operator, and pass it to
' BindGrid. BindGrid runs the query on a provider from DbSelector and disconnects afterwards. The
' dropdown change and Query reset the grid to page 0, while paging sets the requested page before
' rebinding.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls

Partial Class GEN0204
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

    Protected Sub Page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Grid1.Attributes("bordercolor") = "#666666"
        If Not IsPostBack Then
            btn.DataSchema = "GEN0204"
            btn.UserID = Belneren.Web.Business.Business.Userid
            ' Unlike GEN0203, the toolbar here has IsQuery set to True.
            btn.IsQuery = True
            btn.IsExecute = False
            pid.DataBind(iXmlProvider.GetDataView("approcess", "pid<>'DEMO' and pid<>'pop' and pid<>'gen'", "porder "), True, iItemType.ItemIsString)
        End If

    End Sub

#Region "查询及数据绑定"
    ''' <summary>
    ''' sqlstr must be a complete SELECT; the Finally block disconnects the provider even when the
    ''' query or the grid binding throws.
    ''' </summary>
    Private Sub BindGrid(ByVal sqlstr As String)
        Dim objDB As BaseDataProvider = DbSelector.GetDbClass
        Dim dvInfo As DataView
        Try
            dvInfo = objDB.GetDataView(sqlstr)
            Grid1.DataSource = dvInfo
            Grid1.DataBind()
            dvInfo = Nothing
        Finally
            objDB.Disconnect()
        End Try
    End Sub

#End Region

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' Resetting to page 0 keeps a stale page index from pointing past the last page of the
        ' new, possibly shorter result.
        Grid1.CurrentPageIndex = 0
        Dim sqlstr As String
        ' Oracle, DB2 and PostgreSQL concatenate with ||, the others with +; for tbid T01, hpstr becomes
        ' tbid=T01.
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.ORACLE, DbSelector.DBType.AS400, DbSelector.DBType.PgSql
                sqlstr = "select tbid,'tbid='||tbid AS hpstr,tbname,pkey,pid from aptbl"
            Case DbSelector.DBType.SQLServer, DbSelector.DBType.Sybase
                sqlstr = "select tbid,'tbid='+tbid AS hpstr,tbname,pkey,pid from aptbl"
            ' Any unlisted database type falls back to the + form.
            Case Else
                sqlstr = "select tbid,'tbid='+tbid AS hpstr,tbname,pkey,pid from aptbl"
        End Select
        ' An empty value means all processes; single quotes are doubled, so O'K becomes 'O''K'.
        If pid.SelectedItem.Value <> "" Then
            sqlstr = sqlstr + " where pid='" + Replace(pid.SelectedItem.Value, "'", "''") + "'"
        End If
        BindGrid(sqlstr)
    End Sub
    Private Sub Grid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        ' The query is rebuilt from the current dropdown value, so paging stays within the process
        ' currently selected.
        Grid1.CurrentPageIndex = e.NewPageIndex
        Dim sqlstr As String
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.ORACLE, DbSelector.DBType.AS400, DbSelector.DBType.PgSql
                sqlstr = "select tbid,'tbid='||tbid AS hpstr,tbname,pkey,pid from aptbl"
            Case DbSelector.DBType.SQLServer, DbSelector.DBType.Sybase
                sqlstr = "select tbid,'tbid='+tbid AS hpstr,tbname,pkey,pid from aptbl"
            Case Else
                sqlstr = "select tbid,'tbid='+tbid AS hpstr,tbname,pkey,pid from aptbl"
        End Select
        If pid.SelectedItem.Value <> "" Then
            sqlstr = sqlstr + " where pid='" + Replace(pid.SelectedItem.Value, "'", "''") + "'"
        End If
        BindGrid(sqlstr)
    End Sub
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        ' Only the Query button is handled; other toolbar clicks do nothing here.
        If btn.ButtonID = iButtonID.Query Then
            Dim sqlstr As String
            Select Case DbSelector.DataBaseType
                Case DbSelector.DBType.ORACLE, DbSelector.DBType.AS400, DbSelector.DBType.PgSql
                    sqlstr = "select tbid,'tbid='||tbid AS hpstr,tbname,pkey,pid from aptbl"
                Case DbSelector.DBType.SQLServer, DbSelector.DBType.Sybase
                    sqlstr = "select tbid,'tbid='+tbid AS hpstr,tbname,pkey,pid from aptbl"
                Case Else
                    sqlstr = "select tbid,'tbid='+tbid AS hpstr,tbname,pkey,pid from aptbl"
            End Select
            If pid.SelectedItem.Value <> "" Then
                sqlstr = sqlstr + " where pid='" + Replace(pid.SelectedItem.Value, "'", "''") + "'"
            End If
            Grid1.CurrentPageIndex = 0
            BindGrid(sqlstr)
        End If
    End Sub
End Class
