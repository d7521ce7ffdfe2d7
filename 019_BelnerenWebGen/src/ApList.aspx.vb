' Lists which process each program is assigned to, for on-screen query and Excel export. Page_Load
' sets up the toolbar and grid headers on every request and fills the process dropdown only on
' first load. The toolbar Query button and the export button both call GetDataTable. GetDataTable
' copies the model table, adds each row's process name, then filters and sorts the copy through a
' DataView built from the program range and process inputs.
Option Strict On
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
''' <summary>
''' 作業流程權限查詢
''' </summary>
Public Class GEN010201
    Inherits System.Web.UI.Page

    Dim SqlStr As String
    Protected Sub Page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        btn.DataSchema = "GEN010201"
        btn.IsQuery = True
        btn.IsExecute = False
        btn.UserID = Belneren.Web.Business.Business.Userid
        ' Headers are set by column index, so the grid's column order must stay program id,
        ' program name, date, process id, process name.
        Grid1.Columns(0).HeaderText = iMessage.GetString("gen010104_pgid")              '作業代碼
        Grid1.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_pgname")          '作業名稱
        Grid1.Columns(2).HeaderText = iMessage.GetString("GEN01Model_ddate")           '建檔日期
        Grid1.Columns(3).HeaderText = iMessage.GetString("GEN01Process_PID")            '流程編號
        Grid1.Columns(4).HeaderText = iMessage.GetString("GEN01Process_PNAME")          '流程名稱
        Grid1.Attributes("bordercolor") = "#666666"
        If Not IsPostBack Then
            ' Bound only on first load so a postback keeps the user's process selection; entries
            ' are ordered by porder.
            pid.DataBind(iXmlProvider.GetDataView("approcess", "", "porder asc"), True)
        End If
    End Sub
    ''' <summary>
    ''' 根據條件查詢資料
    ''' </summary>
    Private Function GetDataTable() As DataView
        ' The always-true seed lets every condition start with " and". For example, pgid "A" with
        ' an empty end gives "1>0 and pgid>='A'".
        Dim U_Sql As String = "1>0"
        If pgid.iValue = "" And endpgid.iValue <> "" Then
            ' Quotes are doubled so the input stays a literal inside the RowFilter expression.
            U_Sql = U_Sql & " and pgid<='" & Replace(endpgid.iValue, "'", "''") & "'"
        ElseIf pgid.iValue <> "" And endpgid.iValue = "" Then
            U_Sql = U_Sql & " and pgid>='" & Replace(pgid.iValue, "'", "''") & "'"
        ElseIf pgid.iValue <> "" And endpgid.iValue <> "" Then
            U_Sql = U_Sql & " and pgid>='" & Replace(pgid.iValue, "'", "''") & "' and pgid<='" & Replace(endpgid.iValue, "'", "''") & "'"
        End If
        If pid.iValue <> "" Then
            U_Sql = U_Sql & " and pid='" & Replace(pid.iValue, "'", "''") & "'"
        End If
        Dim dt As New DataTable
        ' The copy receives the added pname column, so the provider's own table is left unchanged.
        dt = iXmlProvider.GetDataTable("apmodel").Copy

        Dim colt As New DataColumn
        Dim pname As String
        Dim rec As DataRow
        colt.ColumnName = "pname"
        colt.DataType = Type.GetType("System.String")
        ' The guard avoids an exception when the table already has a pname column.
        If Not dt.Columns.Contains(colt.ColumnName) Then dt.Columns.Add(colt)

        For i As Integer = 0 To dt.Rows.Count - 1
            rec = iXmlProvider.SelectSingleRecord("approcess", dt.Rows(i)("pid"))
            pname = iMessage.GetTitle(rec("titlekey"), CStr(rec("name")))
            rec = Nothing
            dt.Rows(i)("pname") = pname
        Next
        Dim resultView As DataView = dt.DefaultView
        ' The filter is applied only after names are filled, so every model row is looked up, not
        ' just the matching ones.
        resultView.RowFilter = U_Sql
        resultView.Sort = "pid,porder asc"
        dt.Dispose()
        Return resultView
    End Function
    ''' <summary>
    ''' Excel匯出按鈕事件監聽函數.
    ''' </summary>
    Private Sub BtnExcute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnExcute.Click
        Dim dv As DataView = GetDataTable()
        If dv.Count > 0 Then
            ' Returns to page 0 because a smaller result may have fewer pages than the current
            ' index.
            Grid1.CurrentPageIndex = 0
            Grid1.DataSource = dv
            Grid1.DataBind()
        Else
            Grid1.DataSource = Nothing
            Grid1.DataBind()
        End If
        ' Export runs even when the view is empty, after the grid has been bound.
        ExportData.ExportGridToData(dv, Grid1, "ApList", ExportFormat.Excel)
    End Sub
    ''' <summary>
    ''' gridview查詢事件監聽函數
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        If btn.ButtonID = iButtonID.Query Then
            Dim dv As DataView = GetDataTable()
            If dv.Count > 0 Then
                Grid1.CurrentPageIndex = 0
                Grid1.DataSource = dv
                Grid1.DataBind()
            Else
                Grid1.DataSource = Nothing
                Grid1.DataBind()
                btn.MsgBox("礚" & ChrW(&HE785) & "琩高" & ChrW(&HE111) & "魁")
            End If
            dv.Dispose()
        End If
    End Sub
End Class
