' Edits one ReportField record, whose process, model and group are chosen through three cascading
' lists (pid, then pgid, then gid). On first load it either fills Panel1 from the record named in
' the query string, or, when npg is "newload", restores the last selections kept in session so a
' new record starts under the same process, model and group. Changing codeft rebuilds the
' display-type list through GetDisplayTypeData. The toolbar inserts or updates according to page
' mode, or deletes. Load and save share the session keys gen01_pid, gen01_pgid and gen01_gid.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Public Class genReportField
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs on every request, postbacks included, unlike the list setup below.
        databasetype.iValue = System.Configuration.ConfigurationManager.AppSettings("DatabaseType").ToLower
        Me.isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")
        Dim sfilter As String

        If Not IsPostBack Then

            btn.DataSchema = "ReportField"

            Belneren.Web.Business.AccessRight.SetUserRight(btn)

            btn.IsAddNew = False

            ' sfilter has not been assigned yet, so Nothing is passed as the filter for the
            ' process list.
            pid.DataBind(iXmlProvider.GetDataView("approcess", sfilter, "porder asc"), True)

            If Request.QueryString("npg") <> "newload" Then

                Dim dr As DataRow

                ' db_Query fills the Panel1 controls from the record matched by the query string
                ' and returns that row; the filters below read pid.iValue only after this call.
                dr = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)

                sfilter = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sfilter, "porder asc"), True)
                ' The list is bound before its value is set, so the stored pgid can be matched
                ' against the loaded items.
                pgid.iValue = dr("pgid")

                ' gid is narrowed by both keys, e.g. pid "P1" and pgid "M2" give pid='P1' and
                ' pgid='M2', sorted gid descending.
                sfilter = "pid='" & pid.iValue & "'" & " and pgid='" & dr("pgid") & "'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", sfilter, "gid desc"), True)

                gid.iValue = dr("gid")

                fieldtype2.iValue = fieldtype.iValue

                ''for codeft = 02,11,12 than displaytype ddl will load to code.yesno ddl
                Dim dtsource As DataTable = GetDisplayTypeData(codeft.iValue)
                displaytype.DataSource = dtsource
                displaytype.DataBind()
                dtsource.Dispose()

                ' Set only after the list has been rebuilt for the loaded codeft, so the stored
                ' display type is among the items.
                displaytype.iValue = dr("displaytype")

                ''record search condition for save & new New
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue
            Else
                ' New-record path: restores the selections saved by the last load or insert; the
                ' gid filter here uses pgid alone and sorts ascending.
                pid.iValue = Session("gen01_pid")
                sfilter = "pid='" & pid.iValue & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sfilter, "porder asc"), True, , Session("gen01_pgid"))

                sfilter = "pgid='" & pgid.iValue & "'"
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", sfilter, "gid asc"), True, , Session("gen01_gid"))
            End If

        End If

        ' Runs on every request, so nextlevellink2 is copied from nextlevellink each time.
        nextlevellink2.iValue = nextlevellink.iValue

    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged

        pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & pid.iValue & "'", "porder asc"), True)
        ' gid is filtered by pgid.iValue read after pgid has just been rebound, so it follows the
        ' new process's model list.
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid='" & pgid.iValue & "'", "gid desc"), True)

    End Sub

    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged

        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid='" & pgid.iValue & "'", "gid desc"), True)

    End Sub
    Protected Sub codeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles codeft.SelectedIndexChanged
        ''codeft 改變,Display type下拉要跟著改變, codeft = 02,11,12 to 選項不同
        Dim dtsource As DataTable = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = dtsource
        displaytype.DataBind()
        dtsource.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a two-column table, with Name as the shown text and ID as the value: six on/off style
    ''' pairs for "02", three text/value modes for "11" or "12", and an empty table for any other
    ''' code.
    ''' </summary>
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))

        Dim dr As DataRow
        Select Case codeft
            Case "02"
                dr = dt.NewRow
                dr("Name") = "1/0"
                dr("ID") = "10"
                dt.Rows.Add(dr)
                dr = dt.NewRow
                dr("Name") = "Y/N"
                dr("ID") = "YN"
                dt.Rows.Add(dr)
                dr = dt.NewRow
                dr("Name") = "Yes/No"
                dr("ID") = "YesNo"
                dt.Rows.Add(dr)
                dr = dt.NewRow
                dr("Name") = "On/Off"
                dr("ID") = "OnOff"
                dt.Rows.Add(dr)
                dr = dt.NewRow
                dr("Name") = "True/False"
                dr("ID") = "TF"
                dt.Rows.Add(dr)
                dr = dt.NewRow
                dr("Name") = "Open/Close"
                dr("ID") = "OpenClose"
                dt.Rows.Add(dr)
            Case "11", "12"
                dr = dt.NewRow
                dr("Name") = "OnlyText"
                dr("ID") = "onlytext"
                dt.Rows.Add(dr)
                dr = dt.NewRow
                dr("Name") = "OnlyValue"
                dr("ID") = "onlyvalue"
                dt.Rows.Add(dr)
                dr = dt.NewRow
                dr("Name") = "TextAndValue"
                dr("ID") = "textandvalue"
                dt.Rows.Add(dr)
        End Select
        Return dt
    End Function

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick

        Select Case btn.ButtonID
            Case iButtonID.Save
                ' On a successful insert the message moves the page to Edit and the selections go
                ' to session for the next new record; on failure the page stays in Add.
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)

                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        ''record search condition for save & new New
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue
                    Catch ex As Exception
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
                ' Refreshes the copy after the save attempt, whichever branch ran.
                nextlevellink2.iValue = nextlevellink.iValue

            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' Reopens the page with npg=newload, so Page_Load takes the branch that
                    ' restores the session selections.
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Unlike the toolbar Save, this always calls db_Update, whatever the page mode.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            iXmlProcess.db_Update(Panel1, btn.DataSchema)

            btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
        Catch ex As Exception
            btn.MsgBox(ex.Message, PageMode.Edit)
        End Try
    End Sub
End Class
