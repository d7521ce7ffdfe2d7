' Edits one record of the "gen01fieldf" schema through the controls in Panel1. Three dropdowns
' cascade, pid to pgid to gid, filled from the approcess, apmodel and apmodelg views. On first
' load the record is read from the query string and the three selections are stored in session.
' With npg=newload, the selections are restored from session instead. Toolbar saves and deletes go
' through the Panel1 controls, and codeft's choice fills displaytype with a fixed set of options.
Imports Belneren.Web.Utility

Public Class gen02field
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Labels are set on every request, postbacks included, so they always show the current
        ' message text.
        Isquery.Text = iMessage.GetString("gen01fieldg_Isquery")
        isdisplayqr.Text = iMessage.GetString("gen01fieldg_IsDisplay")
        isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")

        ' AppSettings gives Nothing for a missing key and ToLower would then throw, so the
        ' "DatabaseType" key must be configured.
        databasetype.iValue = System.Configuration.ConfigurationManager.AppSettings("DatabaseType").ToLower()

        If Not IsPostBack Then
            ' DataSchema sets both the schema for every db_ call and the page that a delete
            ' transfers to.
            btn.DataSchema = "gen01fieldf"

            Web.Business.AccessRight.SetUserRight(btn)

            Dim condition As String = ""
            ' The empty condition loads every process row, ordered by porder.
            pid.DataBind(DataAccess.iXmlProvider.GetDataView("approcess", condition, "porder asc"), True)
            If Request.QueryString("npg") <> "newload" Then
                ' db_Query fills Panel1, pid included, from the query string, so the pgid and gid
                ' binds below filter on the record's own values.
                DataAccess.iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)

                ' QuoteLiteral wraps the value in quotes, so a pid of 7 gives the filter pid='7'.
                condition = "pid=" & QuoteLiteral(pid.iValue)
                pgid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodel", condition, "porder asc"), True)
                condition = "pid=" & QuoteLiteral(pid.iValue) & " and pgid=" & QuoteLiteral(pgid.iValue)
                gid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodelg", condition, "gid desc"), True)

                ' These session values let a later npg=newload visit, such as the one after a
                ' delete, restore the same selections.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue
            Else
                pid.iValue = Session("gen01_pid")
                condition = "pid=" & QuoteLiteral(pid.iValue)
                ' The extra arguments pass the item type and the saved pgid, which becomes the
                ' preselected item after binding.
                pgid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodel", condition, "porder asc"), True, iItemType.ItemIsString, Session("gen01_pgid"))
                condition = "pgid=" & QuoteLiteral(pgid.iValue)
                gid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodelg", condition, "gid asc"), True, iItemType.ItemIsString, Session("gen01_gid"))
            End If
            NextLevelLink2.iValue = NextLevelLink.iValue
        End If
    End Sub

    ''' <summary>
    ''' pgid is rebound first because gid's filter reads pgid.iValue, which must already be the new
    ''' list's selection.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim condition As String = "pid=" & QuoteLiteral(pid.iValue)
        pgid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodel", condition, "porder asc"), True)
        gid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodelg", "pgid=" & QuoteLiteral(pgid.iValue), "gid desc"), True)
    End Sub

    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        Dim condition As String = "pgid=" & QuoteLiteral(pgid.iValue)
        gid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodelg", condition, "gid desc"), True)
    End Sub

    ''' <summary>
    ''' Quotes are doubled so the value stays one SQL literal, for example O'Brien becomes
    ''' 'O''Brien'.
    ''' </summary>
    Private Shared Function QuoteLiteral(ByVal value As String) As String
        Return "'" & Convert.ToString(value).Replace("'", "''") & "'"
    End Function

    Private Sub codeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles codeft.SelectedIndexChanged
        ' The displaytype options always depend only on the newly chosen codeft code.
        Dim DisplayTable As DataTable = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = DisplayTable
        displaytype.DataBind()
        ' The table is only a data source for this bind and is disposed once the bind is done.
        DisplayTable.Dispose()
    End Sub

    ''' <summary>
    ''' A code other than "02", "11" or "12" returns a table with both columns but no rows, which
    ''' leaves displaytype empty.
    ''' </summary>
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        Dim DisplayTable As New DataTable
        DisplayTable.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        DisplayTable.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))

        Dim theRow As DataRow
        Select Case codeft
            ' Each row's Name is the text that is shown and its ID is the value that is stored.
            Case "02"
                theRow = DisplayTable.NewRow
                theRow("Name") = "1/0"
                theRow("ID") = "10"
                DisplayTable.Rows.Add(theRow)
                theRow = DisplayTable.NewRow
                theRow("Name") = "Y/N"
                theRow("ID") = "YN"
                DisplayTable.Rows.Add(theRow)
                theRow = DisplayTable.NewRow
                theRow("Name") = "Yes/No"
                theRow("ID") = "YesNo"
                DisplayTable.Rows.Add(theRow)
                theRow = DisplayTable.NewRow
                theRow("Name") = "On/Off"
                theRow("ID") = "OnOff"
                DisplayTable.Rows.Add(theRow)
                theRow = DisplayTable.NewRow
                theRow("Name") = "True/False"
                theRow("ID") = "TF"
                DisplayTable.Rows.Add(theRow)
                theRow = DisplayTable.NewRow
                theRow("Name") = "Open/Close"
                theRow("ID") = "OpenClose"
                DisplayTable.Rows.Add(theRow)
            Case "11", "12"
                theRow = DisplayTable.NewRow
                theRow("Name") = "OnlyText"
                theRow("ID") = "onlytext"
                DisplayTable.Rows.Add(theRow)
                theRow = DisplayTable.NewRow
                theRow("Name") = "OnlyValue"
                theRow("ID") = "onlyvalue"
                DisplayTable.Rows.Add(theRow)
                theRow = DisplayTable.NewRow
                theRow("Name") = "TextAndValue"
                theRow("ID") = "textandvalue"
                DisplayTable.Rows.Add(theRow)
        End Select
        Return DisplayTable
    End Function

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save
                ' Save inserts or updates depending on the toolbar's current page mode.
                If btn.PgMode = PageMode.Add Then
                    Try
                        DataAccess.iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        ' After a successful insert the toolbar switches to edit mode, so the next
                        ' Save updates this record instead of inserting again.
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        ' Selections are saved to session only after the insert succeeds.
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue
                    Catch ex As Exception
                        ' A failed insert keeps add mode so the user can correct the data and try
                        ' again.
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        DataAccess.iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try
                End If
            Case iButtonID.ConfirmDel
                Try
                    DataAccess.iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' The page reloads with npg=newload, so the dropdowns come back from session
                    ' rather than from the deleted record.
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' This button always updates, whatever the toolbar's mode, and reports the same messages as
    ''' the toolbar's edit-mode Save.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            DataAccess.iXmlProcess.db_Update(Panel1, btn.DataSchema)
            btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
        Catch ex As Exception
            btn.MsgBox(ex.Message, PageMode.Edit)
        End Try
    End Sub

End Class
