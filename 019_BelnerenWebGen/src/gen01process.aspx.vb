' Code-behind for a page that edits one record held in the controls of panel1 and lists its child
' menu rows in an editable grid. On first load it configures the toolbar and grid headers. Unless
' npg=newload, it also loads the record from the query string. It then fills the grid from apmenu
' rows whose pid matches. Toolbar clicks insert, update or delete the record, then register a
' startup script that reloads the sibling frames 'left' and 'right'. Session("gen01_pid") receives
' pid.iValue after a successful load or insert, and btnPost rebuilds the grid on postback.
Imports System.Web.UI.WebControls

Public Class gen01process
    Inherits System.Web.UI.Page
    Private dt As DataTable = New DataTable("qq")

    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setup runs only on the first request; on postbacks the grid is rebuilt only through
        ' btnPost.
        If Not Page.IsPostBack Then
            btn.DataSchema = "gen01process"
            btn.mItems("Save").AutoPostBack = False
            Belneren.Web.Business.AccessRight.SetUserRight(btn)
            DataGrid1.Columns(1).HeaderText = Utility.iMessage.GetString("GEN01Model_SUBMENUCode")
            DataGrid1.Columns(2).HeaderText = Utility.iMessage.GetString("GEN01Model_SUBMENUName")
            DataGrid1.Columns(3).HeaderText = Utility.iMessage.GetString("GEN01Model_SUBMENUorder")
            Me.ViewState("Pid") = Request.QueryString("pid")
            ' npg=newload means a blank form for a new record: nothing is queried, and Btn1 and
            ' ishow stay off until a save succeeds.
            If Request.QueryString("npg") <> "newload" Then
                Try
                    ' db_Query fills panel1's controls from the query string, so pid.iValue is
                    ' read only after it. On failure the message is shown but Btn1 is still
                    ' enabled.
                    DataAccess.iXmlProcess.db_Query(panel1, btn.DataSchema, Request.QueryString)
                    Session("gen01_pid") = pid.iValue
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
                Me.Btn1.Enabled = True
                Me.ishow.Visible = True
            Else
                Me.Btn1.Enabled = False
                Me.ishow.Visible = False
            End If
            ' Runs after the query so the grid filter uses the loaded pid value.
            ReturnGridView(Me.DataGrid1)
        End If
    End Sub
    Private Sub Btn1_Click(sender As System.Object, e As System.EventArgs) Handles Btn1.Click
        ' Both targets open with npg=newload; mode=gen only chooses which page.
        If Request.Item("mode") = "gen" Then
            Response.Redirect("gen01Form.aspx?npg=newload")

        Else
            Response.Redirect("gen01model.aspx?npg=newload")
        End If
    End Sub
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        ' The script tag is opened here and closed after the Select, so a script is registered for
        ' every toolbar button, even when no line is added.
        Dim sScript As String = "<script language='javascript'>" & vbNewLine

        Select Case btn.ButtonID
            Case iButtonID.Save
                ' PgMode decides between insert and update; any other mode adds nothing to the
                ' script.
                If btn.PgMode = PageMode.Add Then
                    Try
                        DataAccess.iXmlProcess.db_Insert(panel1, btn.DataSchema)
                        btn.MsgBox(Utility.iMessage.GetString("Save_Success"), PageMode.Edit)
                        Session("gen01_pid") = pid.iValue
                        Btn1.Enabled = True
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try
                    If Request.Item("mode") = "gen" Then
                        ' The frame-reload line is appended even when the insert failed, and both
                        ' branches use the same URL.
                        sScript += "parent.frames['left'].document.location.href='gen01Grid.aspx?npg=newload';" & vbNewLine
                    Else
                        sScript += "parent.frames['left'].document.location.href='gen01Grid.aspx?npg=newload';" & vbNewLine
                    End If

                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        DataAccess.iXmlProcess.db_Update(panel1, btn.DataSchema)
                        btn.MsgBox(Utility.iMessage.GetString("Save_Success"), PageMode.Edit)
                        Btn1.Enabled = True
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try
                    If Request.Item("mode") = "gen" Then
                        sScript += "parent.frames['left'].document.location.href='gen01Grid.aspx';" & vbNewLine
                    Else
                        sScript += "parent.frames['left'].document.location.href='gen01Grid.aspx';" & vbNewLine
                    End If
                End If
            Case iButtonID.ConfirmDel
                Try
                    DataAccess.iXmlProcess.db_Delete(panel1, btn.DataSchema)
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                    ' Leaving here skips script registration, so the frames are not reloaded after
                    ' a failed delete.
                    Exit Sub
                End Try
                If Request.Item("mode") = "gen" Then
                    sScript += "parent.frames['left'].document.location.href='gen01Grid.aspx';" & vbNewLine
                    ' The right frame returns to this page as a blank form, keeping mode=gen when
                    ' it was present.
                    sScript += "parent.frames['right'].document.location.href='gen01process.aspx?npg=newload&mode=gen';" & vbNewLine
                Else
                    sScript += "parent.frames['left'].document.location.href='gen01Grid.aspx';" & vbNewLine
                    sScript += "parent.frames['right'].document.location.href='gen01process.aspx?npg=newload';" & vbNewLine
                End If
        End Select

        sScript += "</script>" & vbNewLine

        ' The key "reloadrole" with type String allows one such script per request.
        Page.ClientScript.RegisterStartupScript(GetType(String), "reloadrole", sScript)
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        dt.Dispose()
    End Sub

    Private Sub ReturnGridView(ByVal inGridView As Belneren.Web.UI.WebControls.iEditGridView)
        DataGrid1.Attributes("bordercolor") = "#666666"

        ' This local table shadows the page-level dt and is disposed at the end of this method.
        Dim dt As New DataTable("apfield2")
        Dim dr As DataRow
        Dim rd As DataRow()
        dt.Columns.Add(New DataColumn("code", GetType(String)))
        dt.Columns.Add(New DataColumn("fname", GetType(String)))
        dt.Columns.Add(New DataColumn("fporder", GetType(String)))
        dt.Columns.Add(New DataColumn("ftitlekey", GetType(String)))

        ' Single quotes are doubled before the filter is built, so a pid of a'b becomes
        ' pid='a''b'.
        rd = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apmenu", "pid='" & Replace(pid.iValue, "'", "''") & "'")
        For Each rs As DataRow In rd
            dr = dt.NewRow
            dr("code") = rs("code")
            dr("fname") = rs("name")
            dr("fporder") = rs("porder")
            dr("ftitlekey") = rs("titlekey")
            dt.Rows.Add(dr)
        Next

        ' With no matching rows, one blank row is bound so the grid still renders a row that the
        ' client can fill in.
        If dt.Rows.Count = 0 Then
            dt.Rows.Add(dt.NewRow) '須加入空的row否則溝通會有問題
            inGridView.DataSource = dt
            inGridView.DataBind()
            ' The update panel is assigned before RegisterScript in both branches.
            inGridView.iUpdatePanel = Me.up1
            inGridView.RegisterScript()
            inGridView.Rows(0).Attributes.Item("RowState") = "RowState.Add" '設定為新增 updatepanel 送回由前端判斷
            inGridView.Rows(0).Attributes.Item("bgcolor") = "LightGreen" '設定為新增底色為淡綠=lightgreen, yellow為更新
        Else
            inGridView.DataSource = dt
            inGridView.DataBind()
            inGridView.iUpdatePanel = Me.up1
            inGridView.RegisterScript()
        End If

        dt.Dispose()

    End Sub

    Private Sub btnPost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPost.Click
        ReturnGridView(DataGrid1)
    End Sub

    Private Sub DataGrid1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DataGrid1.RowDataBound
        ' Each row's link parameter starts from the current pid.
        Dim sParam As String = "pid=" & pid.iValue

        With e.Row
            Select Case .RowType
                Case DataControlRowType.DataRow
                    ' Rows with an empty code cell, such as the placeholder row, get no link.
                    ' Cells(1) is the code and Cells(4) the title key, so pid 5, code A1 and title
                    ' key T give "pid=5&code=A1&titlekey=T".
                    If .Cells(1).Text <> "" Then
                        sParam += "&code=" + .Cells(1).Text + "&titlekey=" + .Cells(4).Text
                        ' The last cell's content is replaced by a "..." link.
                        With .Cells(.Cells.Count - 1)
                            .Controls.Clear()
                            Dim hp As New HyperLink
                            hp.Text = "..."
                            hp.Width = "15"
                            ' The parameter string is escaped so it can sit inside the
                            ' single-quoted JavaScript argument.
                            hp.Attributes.Add("onclick", "javascript:OpenWindow('" + System.Web.HttpUtility.JavaScriptStringEncode(sParam) + "');")
                            hp.Style.Item("cursor") = "pointer"
                            hp.BorderStyle = BorderStyle.Outset
                            hp.BackColor = System.Drawing.Color.Silver
                            hp.BorderWidth = "2"
                            .Controls.Add(hp)
                        End With
                        .Attributes.Item("RowState") = "RowState.Edit" '設定為edit
                    End If

            End Select
        End With
    End Sub


End Class
