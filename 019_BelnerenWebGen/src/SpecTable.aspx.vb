' Lists records of "aptable" in a paged grid and deletes the ones the user selects. The list is
' filtered by text typed into tbid, matched against both tbid and name, and optionally by a pid
' chosen from the "approcess" list. On the first request Page_Load sets the column headers from
' message strings and fills the pid list. Changing pid, or pressing Query, resets to the first
' page and rebinds through BindGrid. ConfirmDel deletes each posted tbid and then rebinds the same
' way.
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Configuration
Imports Belneren.Web.Utility

Partial Class SpecTableg
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Me.Grid1.Attributes("bordercolor") = "#666666"
            Me.Grid1.Columns(1).HeaderText = iMessage.GetString("bas010197_tbid")
            Me.Grid1.Columns(2).HeaderText = iMessage.GetString("bas010197_tbname")
            Me.Grid1.Columns(3).HeaderText = iMessage.GetString("GEN01MODELG_PID")

            Me.btn.DataSchema = "SpecTableg"
            Me.pid.DataBind(iXmlProvider.GetDataView("approcess", "", "porder asc"), True, iItemType.ItemIsString)

        End If
    End Sub

    Private Sub BindGrid()
        ' Doubling single quotes keeps the typed text inside the filter's string literal. An empty
        ' box gives like '%%' on both columns.
        Dim wstr As String = "(tbid like '%" & Replace(Me.tbid.iValue, "'", "''") & "%' or name like '%" & Replace(Me.tbid.iValue, "'", "''") & "%')"
        ' The pid condition is added only when a pid is chosen, so with no choice all pids are
        ' listed.
        If Me.pid.iValue <> "" Then wstr = wstr & " and pid='" & Replace(Me.pid.iValue, "'", "''") & "'"
        Dim dv As DataView = iXmlProvider.GetDataView("aptable", wstr, "tbid asc")
        Me.Grid1.DataSource = dv
        Me.Grid1.DataBind()
        dv.Dispose()
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' Returning to page 0 keeps a page index from the previous result from being applied to a
        ' new, possibly shorter one.
        Me.Grid1.CurrentPageIndex = 0
        BindGrid()
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        If Me.btn.ButtonID = iButtonID.Query Then
            Me.Grid1.CurrentPageIndex = 0
            BindGrid()
        ElseIf Me.btn.ButtonID = iButtonID.ConfirmDel Then
            Dim vFid, delRecord As String
            delRecord = Request.Item("delRecord")
            ' delRecord is a comma-separated list of tbid values, so "A,B," splits into "A", "B"
            ' and "". The empty entry is skipped below.
            For Each vFid In Split(delRecord, ",")
                If vFid <> "" Then
                    iXmlProvider.DeleteRecords("aptable", "tbid='" & Replace(vFid, "'", "''") & "'")
                End If
            Next
            ' The list is rebound after deleting so removed rows disappear, starting again from
            ' the first page.
            Me.Grid1.CurrentPageIndex = 0
            BindGrid()
        End If

    End Sub


End Class
