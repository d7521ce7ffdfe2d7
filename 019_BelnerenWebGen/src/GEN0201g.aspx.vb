' Lists the rows of apmodel, sorted by porder, in a paged grid that can be filtered by the group
' picked in the pid dropdown. Page_Load localizes the grid headers and, on first load only, fills
' the dropdown from approcess without the DEMO and gen groups. A dropdown change, a Query toolbar
' click, a grid search and a paging request all rebind through BindGrid. All but paging first
' reset to page 0.
Imports Belneren.Web.Business
Imports Belneren.Web.UI
Imports Belneren.Web.DataAccess
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Partial Public Class GEN0201g
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These headers are set again on every request, postbacks included.
        Grid1.Columns(1).HeaderText = iMessage.GetString("gen010104_pgid")
        Grid1.Columns(2).HeaderText = iMessage.GetString("gen01fieldg_pgname")
        Grid1.Columns(3).HeaderText = iMessage.GetString("GEN01Model_Porder")
        Grid1.Attributes("bordercolor") = "#666666"

        If Not IsPostBack Then
            btn.DataSchema = "GEN0201g"
            AccessRight.SetUserRight(btn)

            '系統程式群組選單
            pid.DataBind(iXmlProvider.GetDataView("approcess", "pid<>'DEMO' and pid<>'gen'", "porder"), True, iItemType.ItemIsString)
        End If
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' A new filter can give fewer pages than the current index, so the grid goes back to the
        ' first page before rebinding.
        Grid1.CurrentPageIndex = 0
        BindGrid(pid.iValue)
    End Sub

    Private Sub Grid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        ' Paging keeps the current filter and only moves to the page index the grid asked for.
        Grid1.CurrentPageIndex = e.NewPageIndex
        BindGrid(pid.iValue)
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        If btn.ButtonID = iButtonID.Query Then
            Grid1.CurrentPageIndex = 0
            BindGrid(pid.iValue)
        End If
    End Sub

    Private Sub Grid1_SearchData(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.SearchData
        Grid1.CurrentPageIndex = 0
        BindGrid(pid.iValue)
    End Sub

    Private Sub BindGrid(ByVal pidString As String)
        Dim dv As DataView
        ' With no group chosen, every model except the DEMO and gen groups is shown, the same
        ' groups the dropdown leaves out. Choosing a group such as ABC builds the filter
        ' pid='ABC'.
        If pidString = "" Then
            dv = iXmlProvider.GetDataView("apmodel", "pid<>'DEMO' and pid<>'gen'", "porder")
            Me.Grid1.DataSource = dv
            Me.Grid1.DataBind()
        Else
            dv = iXmlProvider.GetDataView("apmodel", "pid='" + pidString + "'", "porder")
            dv.RowFilter = "pid='" + pidString + "'"
            Me.Grid1.DataSource = dv
            Me.Grid1.DataBind()
        End If
    End Sub

End Class
