Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.UI

Partial Class GEN0201bg
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Column headers are set on every request, postbacks included, from resource keys for columns
    ''' 1 to 4.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Grid1.Columns(1).HeaderText = iMessage.GetString("GEN0201bg_Porder")
        Grid1.Columns(2).HeaderText = iMessage.GetString("GEN0201bg_MEMO")
        Grid1.Columns(3).HeaderText = iMessage.GetString("GEN01Model_Porder")
        Grid1.Columns(4).HeaderText = iMessage.GetString("GEN0201bg_CODE")

        ' The first-request branch binds the toolbar, fills the code type options 01 to 03 and
        ' lists every aphelp row for pgid2 from the query string.
        Grid1.Attributes("bordercolor") = "#666666"
        If IsPostBack = False Then
            '将本网页和图形工具栏绑定，绑定后图形工具栏的按键事件在本页面执行
            btn.DataSchema = "GEN0201bg"
            AccessRight.SetUserRight(btn)

            Dim li As New ListItem
            li.Value = "01"
            li.Text = iMessage.GetString("GEN0201bg_opmemo")
            Me.codetype.Items.Add(li)

            li = New ListItem
            li.Value = "02"
            li.Text = iMessage.GetString("GEN0201bg_mainmemo")
            Me.codetype.Items.Add(li)

            li = New ListItem
            li.Value = "03"
            li.Text = iMessage.GetString("GEN0201bg_about")
            Me.codetype.Items.Add(li)

            Dim dv As DataView
            ' Single quotes are doubled for the filter expression, so pgid2 A'B becomes
            ' pgid2='A''B'.
            dv = iXmlProvider.GetDataView("aphelp", "pgid2='" & Replace(Request.QueryString("pgid2"), "'", "''") & "'")
            If dv.Count > 0 Then
                Grid1.CurrentPageIndex = 0
                Me.Grid1.DataSource = dv
                Grid1.DataBind()
                Dim dgi As DataGridItem
                For Each dgi In Grid1.Items
                    Dim link As HyperLink
                    ' Each row's first control in cell 1 is a HyperLink. pgid2 and pgid are
                    ' appended so the opened page gets the same context.
                    link = dgi.Cells(1).Controls(0)
                    link.NavigateUrl = link.NavigateUrl & "&pgid2=" & Request.QueryString("pgid2") & "&pgid=" & Request.QueryString("pgid")
                    dgi.Cells(2).Wrap = True

                    ' The stored codes 01, 02 and 03 are replaced with the same texts the dropdown
                    ' shows. Any other value is displayed as stored.
                    If dgi.Cells(4).Text = "01" Then
                        dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_opmemo")
                    ElseIf dgi.Cells(4).Text = "02" Then
                        dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_mainmemo")
                    ElseIf dgi.Cells(4).Text = "03" Then
                        dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_about")
                    End If

                Next
            Else
                ' With no rows, binding Nothing clears the grid and the page index resets.
                Grid1.CurrentPageIndex = 0
                Me.Grid1.DataSource = Nothing
                Grid1.DataBind()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The grid keeps no data source across postbacks, so paging rebuilds the filter and rebinds.
    ''' With codetype "02" the filter is pgid2='X' and codetype='02'.
    ''' </summary>
    Private Sub Grid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        Dim dv As DataView
        Dim filter As String
        Grid1.CurrentPageIndex = e.NewPageIndex
        If codetype.iValue = "" Then
            filter = "pgid2='" & Replace(Request.QueryString("pgid2"), "'", "''") & "'"
        Else
            filter = "pgid2='" & Replace(Request.QueryString("pgid2"), "'", "''") & "' and codetype='" & Replace(codetype.iValue, "'", "''") & "'"
        End If
        dv = iXmlProvider.GetDataView("aphelp", filter)
        If dv.Count > 0 Then
            Me.Grid1.DataSource = dv
            Grid1.DataBind()
            Dim dgi As DataGridItem
            For Each dgi In Grid1.Items
                Dim link As HyperLink
                ' The link and code text fixes must be redone after every DataBind, because
                ' binding regenerates the rows.
                link = dgi.Cells(1).Controls(0)
                link.NavigateUrl = link.NavigateUrl & "&pgid2=" & Request.QueryString("pgid2") & "&pgid=" & Request.QueryString("pgid")
                dgi.Cells(2).Wrap = True

                If dgi.Cells(4).Text = "01" Then
                    dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_opmemo")
                ElseIf dgi.Cells(4).Text = "02" Then
                    dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_mainmemo")
                ElseIf dgi.Cells(4).Text = "03" Then
                    dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_about")
                End If
            Next
        Else
            Grid1.CurrentPageIndex = 0
            Me.Grid1.DataSource = Nothing
            Grid1.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' The filter is the same as in paging, but the page index returns to 0 so a smaller result is
    ''' not shown past its last page.
    ''' </summary>
    Private Sub codetype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles codetype.SelectedIndexChanged
        Dim dv As DataView
        Dim filter As String
        If codetype.iValue = "" Then
            filter = "pgid2='" & Replace(Request.QueryString("pgid2"), "'", "''") & "'"
        Else
            filter = "pgid2='" & Replace(Request.QueryString("pgid2"), "'", "''") & "' and codetype='" & Replace(codetype.iValue, "'", "''") & "'"
        End If
        dv = iXmlProvider.GetDataView("aphelp", filter)
        If dv.Count > 0 Then
            Grid1.CurrentPageIndex = 0
            Me.Grid1.DataSource = dv
            Grid1.DataBind()
            Dim dgi As DataGridItem
            For Each dgi In Grid1.Items
                Dim link As HyperLink
                link = dgi.Cells(1).Controls(0)
                link.NavigateUrl = link.NavigateUrl & "&pgid2=" & Request.QueryString("pgid2") & "&pgid=" & Request.QueryString("pgid")
                dgi.Cells(2).Wrap = True

                If dgi.Cells(4).Text = "01" Then
                    dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_opmemo")
                ElseIf dgi.Cells(4).Text = "02" Then
                    dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_mainmemo")
                ElseIf dgi.Cells(4).Text = "03" Then
                    dgi.Cells(4).Text = iMessage.GetString("GEN0201bg_about")
                End If
            Next
        Else
            Grid1.CurrentPageIndex = 0
            Me.Grid1.DataSource = Nothing
            Grid1.DataBind()
        End If
    End Sub


#Region " 图形工具栏处理事件 "
    ''' <summary>
    ''' delRecord is a comma-separated list. "3,7" deletes keys (pgid2, "3") and (pgid2, "7") from
    ''' aphelp.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        '工具栏按钮Delete
        If btn.ButtonID = iButtonID.ConfirmDel Then
            Dim delRecords As String = Request("delRecord")
            Dim records() As String = Split(delRecords, ",")
            ' One two-slot key array is reused for each record. Slot 0 is always the page's pgid2,
            ' so only rows under that pgid2 are addressed.
            Dim key(1) As Object
            Dim record As String
            For Each record In records
                key(0) = Request.QueryString("pgid2")
                key(1) = record
                iXmlProvider.DeleteRecord("aphelp", key)
            Next
            ' LoadHead refreshes the toolbar. The grid is not rebound in this handler.
            btn.LoadHead()

        End If

    End Sub

#End Region


End Class
