' Edits one field record held in Panel1, using the toolbar's DataSchema for every database call.
' On the first request it fills the cascading pid, pgid and gid lists. It then either loads the
' record named by the query string or, when npg is "newload", restores the last chosen pid, pgid
' and gid from session. The session keys are written after a query and after a successful insert,
' which lets a later newload reopen the same group. A codeft choice decides which displaytype
' options are offered, and the toolbar inserts, updates or deletes according to the page mode.
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web
Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Partial Public Class gen08fieldg
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The three label texts are set on every request, while list binding and record loading run
    ''' only on the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal Sender As Object, _
                            ByVal e As System.EventArgs) Handles Me.Load
        Isquery.Text = iMessage.GetString("gen01fieldg_Isquery")
        isdisplayqr.Text = iMessage.GetString("gen01fieldg_IsDisplay")
        isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")

        If Not IsPostBack Then
            ' DataSchema is set first because db_Query and the save and delete handlers all read
            ' it from btn.
            btn.DataSchema = "gen08fieldg"
            Call AccessRight.SetUserRight(btn)

            Dim strRowFilter As String = ""
            ' The filter is still empty here, so every approcess row is listed, ordered by porder.
            pid.DataBind(iXmlProvider.GetDataView("approcess", strRowFilter, "porder asc"), True)
            If Request.QueryString("npg") <> "newload" Then
                ' The filters that follow read pid, pgid, gid and fid through iValue, so they
                ' depend on the state after this query.
                Dim drSelect As DataRow = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                strRowFilter = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", strRowFilter, "porder asc"), True)
                strRowFilter = "pid='" & pid.iValue & "' and pgid='" & pgid.iValue & "'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", strRowFilter, "gid desc"), True)
                ' msgtext lists the other fields of the same group and leaves out the current
                ' field itself.
                strRowFilter = "gid='" & gid.iValue & "' and fid<>'" & fid.iValue & "'"
                msgtext.DataBind(iXmlProvider.GetDataView("apfieldquery", strRowFilter, "porder "), True)
                ' The stored value is assigned after the list is bound, so the option it names is
                ' already present.
                msgtext.iValue = drSelect.Item("msgtext")
                ' These values let a later "newload" visit rebuild the same dropdown selection.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue

                ' Every apmodel row with this pgid is checked and rows with a null codept are
                ' skipped. A "03" code locks isdisplayqr, and any other code locks autopb and
                ' codedf. When several rows match, both locks can apply.
                Dim drx() As DataRow = iXmlProvider.SelectRecords("apmodel", "pgid='" & pgid.iValue & "'")
                For Each dr As DataRow In drx
                    If Not IsDBNull(dr("codept")) Then
                        If dr("codept") = "03" Then
                            isdisplayqr.ReadOnly = True
                            isdisplayqr.Enabled = False
                        Else
                            autopb.ReadOnly = True
                            autopb.Enabled = False
                            codedf.Enabled = False
                        End If
                    End If
                Next
                ' The displaytype options depend on the loaded codeft, and the record's stored
                ' displaytype is passed in as the selection.
                Dim dt As DataTable = GetDisplayTypeData(codeft.iValue)
                displaytype.DataBind(dt.DefaultView, , , drSelect("displaytype"))
                dt.Dispose()
            Else
                ' In this branch gid is filtered by pgid alone and sorted ascending, while the
                ' other paths sort gid descending.
                pid.iValue = Session("gen01_pid")
                strRowFilter = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", strRowFilter, "porder asc"), True, , Session("gen01_pgid"))
                strRowFilter = "pgid='" & pgid.iValue & "'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", strRowFilter, "gid asc"), True, , Session("gen01_gid"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' pgid is rebound first, so the gid filter uses the pgid value that results from the new pid.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles pid.SelectedIndexChanged
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & pid.iValue & "'", "porder asc"), True)
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid='" & pgid.iValue & "'", "gid desc"), True)
    End Sub
    Private Sub pgid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles pgid.SelectedIndexChanged
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid='" & pgid.iValue & "'", "gid desc"), True)
    End Sub
    '連動--藉由欄位來顯示Value
    Private Sub codeft_SelectedIndexChanged(sender As Object, e As EventArgs) Handles codeft.SelectedIndexChanged
        ' The options are rebuilt with no stored selection, and the table is disposed after
        ' binding.
        Dim dt As DataTable = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = dt
        displaytype.DataBind()
        dt.Dispose()
    End Sub



    '設定DisplayType顯示名稱
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        ' The result always has string columns Name and ID. For example, "02" yields six two-state
        ' formats, "11" or "12" yields three text/value modes, and "16" yields table or dropdown.
        ' Any other code gives an empty table.
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        Dim row As DataRow

        Select Case codeft
            Case "02"
                row = dt.NewRow
                row("Name") = "1/0"
                row("ID") = "10"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "Y/N"
                row("ID") = "YN"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "Yes/No"
                row("ID") = "YesNo"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "On/Off"
                row("ID") = "OnOff"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "True/False"
                row("ID") = "TF"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "Open/Close"
                row("ID") = "OpenClose"
                dt.Rows.Add(row)
            Case "11", "12"
                row = dt.NewRow
                row("Name") = "OnlyText"
                row("ID") = "onlytext"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "OnlyValue"
                row("ID") = "onlyvalue"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "TextAndValue"
                row("ID") = "textandvalue"
                dt.Rows.Add(row)
            Case "16"
                row = dt.NewRow
                row("Name") = "Table"
                row("ID") = "table"
                dt.Rows.Add(row)
                row = dt.NewRow
                row("Name") = "DropDown"
                row("ID") = "dropdown"
                dt.Rows.Add(row)
        End Select

        Return dt
    End Function

    Private Sub btn_ToolBarClick(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles btn.ToolBarClick
        ' Save inserts in Add mode and updates in Edit mode, and ConfirmDel deletes the record.
        ' Other buttons do nothing here.
        Select Case btn.ButtonID
            Case iButtonID.Save
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        ' After a successful insert the page switches to Edit mode, so a second
                        ' Save updates the same record.
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        ' The session is updated only when the insert succeeds, so a failed insert
                        ' leaves the previous restore point intact.
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue
                    Catch ex As Exception
                        ' On failure the page stays in Add mode, so the user can correct the input
                        ' and retry the insert.
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try
                End If
            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' After deletion the page reopens in newload mode, which rebuilds the lists
                    ' from the session values.
                    Server.Transfer("gen08fieldg.aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' This button always calls db_Update whatever the page mode, unlike the toolbar Save.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            iXmlProcess.db_Update(Panel1, btn.DataSchema)
            btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
        Catch ex As Exception
            btn.MsgBox(ex.Message, PageMode.Edit)
        End Try

    End Sub
End Class
