' Lists records in a paged grid filtered by a range on the hid column, and deletes records whose
' ids the client posts. The first load only sets the button bar's DataSchema; later postbacks act
' on btn.btnid. Query builds a where-fragment from the begin and end boxes, and ConfirmDel removes
' each posted id; both then rebind from page 0. ViewState("sqlstr") carries the last filter, so
' deletes and page changes keep the current query.
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Data.iXdb

Public Class bas010109g
    Inherits System.Web.UI.Page

    Protected WithEvents Grid1 As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnhandle1 As Global.Belneren.Web.Modular.btnbg
    Protected WithEvents beghid As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents endhid As Global.Belneren.Web.UI.WebControls.iTextBox

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '所需的设计器代码
        InitializeComponent()
    End Sub

#End Region
    Protected Sub Page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim btn As Belneren.Web.Modular.btnbg = btnhandle1
        Dim sqlstr As String
        If Not IsPostBack Then
            btn.DataSchema = "bas010109g"
        Else
            If btn.btnid = Belneren.Web.Modular.ButtionID.Query Then
                Dim beghour As String = Me.beghid.iValue.Trim
                Dim endhour As String = Me.endhid.iValue.Trim
                ' Begin "08" with a blank end gives hid>='08', and both filled gives a range. Both
                ' blank leaves sqlstr Nothing, so the grid binds without a filter. Doubling single
                ' quotes keeps the typed text inside the SQL string literal.
                If beghour = "" And Not endhour = "" Then
                    sqlstr += "hid<='" & Replace(endhour, "'", "''") & "'"
                ElseIf Not beghour = "" And endhour = "" Then
                    sqlstr += "hid>='" & Replace(beghour, "'", "''") & "'"
                ElseIf Not beghour = "" And Not endhour = "" Then
                    sqlstr += "hid >= '" & Replace(beghour, "'", "''") & "' and  hid<='" & Replace(endhour, "'", "''") & "'"
                End If
                Me.ViewState("sqlstr") = sqlstr
                ' A new filter can yield fewer pages than the old page index, so paging restarts
                ' at the first page.
                Me.Grid1.CurrentPageIndex = 0
                BindGrid(Me.ViewState("sqlstr"))
            End If
            If btn.btnid = Belneren.Web.Modular.ButtionID.ConfirmDel Then
                Dim strArr As String() = Split(Request("delRecord"), ",")
                Dim tx As Object
                For Each tx In strArr
                    Try
                        DeleteRecord("apautoid", tx)
                    Catch ex As Exception
                        btn.Message = "删除记录出现错误！请重试一次！"
                        ' Stops at the first failed id; ids deleted before it stay deleted, and
                        ' the grid is still rebound below.
                        Exit For
                    End Try
                Next
                Me.Grid1.CurrentPageIndex = 0
                BindGrid(Me.ViewState("sqlstr"))
            End If
        End If
    End Sub

    Private Sub BindGrid(ByVal sqlstr As String)
        Dim dv As DataView = GetDataView("apautoid", sqlstr)
        Me.Grid1.DataSource = dv
        Me.Grid1.DataBind()
        dv = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds with the saved filter, because the grid pages only over data bound on this request.
    ''' </summary>
    Private Sub Grid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        Me.Grid1.CurrentPageIndex = e.NewPageIndex
        BindGrid(Me.ViewState("sqlstr"))
    End Sub

End Class
