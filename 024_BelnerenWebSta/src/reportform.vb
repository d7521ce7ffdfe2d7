''' <summary>
''' A report page that builds a parameter form and a report table through an analyzer chosen by
''' database type. It takes the program id from the "gid" query string, fills two field lists from
''' the apfield definitions and stores the id in the btncuber control. On postback it passes the
''' form values and the chosen summary field to the analyzer. It then exposes the returned column
''' data through public string fields.
''' </summary>
Public Class reportform
    Inherits System.Web.UI.Page
    Public ColSpan As String
    Public MaxCol As String
    Public ColumnValue As String
    Protected WithEvents ReportTable As System.Web.UI.WebControls.Table
    Protected WithEvents btnhandle1 As System.Web.UI.UserControl
    Protected WithEvents SumField As Belneren.Web.UI.WebControls.iListBox
    Protected WithEvents InputTable As System.Web.UI.WebControls.Table
    Protected WithEvents sameRatio As Belneren.Web.UI.WebControls.iRadioButtonList
    Protected WithEvents AllQueryField As Belneren.Web.UI.WebControls.iListBox

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法。
        '不要使用代码编辑器修改它。

        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim btn As btncuber = btnhandle1
        Dim dbt As Belneren.Web.Modular.iAnalyzer
        Dim inputParams As Collections.Specialized.NameValueCollection
        Dim dicparams As Collections.Specialized.NameValueCollection
        Dim x As Integer
        btn.msgbox = ""
        ' The PgSql analyzer is used only for PgSql; every other database type gets SqlAnalyzer.
        If DataAccess.DbSelector.DataBaseType = DataAccess.DbSelector.DBType.PgSql Then dbt = New PgSqlAnlayzer Else dbt = New SqlAnalyzer
        '第一次加载初始化按钮加载
        If Not IsPostBack Then
            ' The page's Load runs before the control's Load, so ProgID is already in ViewState
            ' when the control's SetUserRight reads it.
            btn.progid = Request.QueryString("gid")
            '读取字段定义，将可查询的字段与不可查询的字段读入不同的ListBox中
            AllQueryField.databind(Belneren.Web.Data.iXdb.GetDataView("apfield", "gid='" & Replace(btn.progid, "'", "''") & "' and isquery='1'and isdisplayqr='1'", "porder asc"), False)
            SumField.databind(Belneren.Web.Data.iXdb.GetDataView("apfield", "gid='" & Replace(btn.progid, "'", "''") & "' and isquery<>'1'", "porder asc"), False)
            SumField.SelectedIndex = 0
        End If
        Try
            With dbt
                .pgid = btn.ProgID
                .FormTable = Me.InputTable
                ' The input form is regenerated on every request, and its values are returned as
                ' inputParams. If this step throws, inputParams stays Nothing for the report step
                ' below.
                inputParams = .GenerateInputTable(IsPostBack)
            End With

        Catch Err As Exception
            btn.msgbox = Err.Message
        End Try
        ' ColSpan defaults to "0", so the page still has a value when no report is built.
        ColSpan = "0"

        If IsPostBack Then
            Try

                With dbt
                    .pgid = btn.ProgID
                    .ReportTable = Me.ReportTable
                    ' The report uses the text of the selected summary field; on first load that
                    ' is the first entry.
                    dicparams = .GenerateReportTable(inputParams, SumField.SelectedText)
                End With
                ColumnValue = dicparams.Item("col")
                ColSpan = dicparams.Item("colspan")
                ' The loop joins maxCol0 through maxCol(n-1), each followed by a comma. For
                ' example, ColSpan "2" with values a and b gives "a,b,".
                For x = 0 To CInt(ColSpan) - 1
                    MaxCol = MaxCol & dicparams.Item("maxCol" & (x).ToString) & ","
                Next
            Catch Err As Exception
                btn.msgbox = Err.Message
            End Try
        End If
    End Sub


End Class
