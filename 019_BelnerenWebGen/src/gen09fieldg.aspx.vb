' An ASP.NET page that edits one record of the "gen09fieldg" data schema through the controls in
' Panel1. It has cascading lists pid → pgid → gid, and two display-type lists that depend on the
' codeft and codeftg values. On the first request Page_Load either loads the record named in the
' query string, or (with npg=newload) restores the last pid/pgid/gid choices from session. The
' selection handlers rebind the dependent lists. The toolbar inserts, updates or deletes. A delete
' transfers back to this page with npg=newload, so the session keys written on load and insert
' decide what it shows next.
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Business
Imports System.Data
Imports System.Configuration
Public Class gen09fieldg
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        databasetype.iValue = ConfigurationManager.AppSettings("DatabaseType").ToLower
        isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")
        isdisplayqr.Text = iMessage.GetString("gen01fieldg_IsDisplay")
        Isquery.Text = iMessage.GetString("gen01fieldg_Isquery")
        IsDisplay.Text = iMessage.GetString("gen01fieldg_isdisplaygrid")
        ' Lists are bound and the record loaded only on the first request; on postbacks the
        ' handlers below rebind whatever a selection change affects.
        If Not IsPostBack Then
            Dim row As DataRow
            btn.DataSchema = "gen09fieldg"
            AccessRight.SetUserRight(btn)
            Dim condition As String
            condition = ""
            ' An empty condition loads every approcess row, ordered by porder.
            pid.DataBind(iXmlProvider.GetDataView("approcess", condition, "porder asc"), True)
            pagetype.iValue = Request("pagetype")
            ' npg=newload is the marker the delete branch adds when it transfers here; in that
            ' case no record is queried and the previous selections come from session.
            If Not Request.QueryString("npg") = "newload" Then
                ' Assumes the excludetype list declares at least six items, since indexes 0 to 5
                ' are set directly.
                excludetype.Items(0).Text = iMessage.GetString("excludetype_0")
                excludetype.Items(1).Text = iMessage.GetString("excludetype_1")
                excludetype.Items(2).Text = iMessage.GetString("excludetype_2")
                excludetype.Items(3).Text = iMessage.GetString("excludetype_3")
                excludetype.Items(4).Text = iMessage.GetString("excludetype_4")
                excludetype.Items(5).Text = iMessage.GetString("excludetype_5")
                ' If the query fails, row stays Nothing, the message is shown and loading
                ' continues, so both display-type lists bind with no preselected value.
                Try
                    row = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.NoSet)
                End Try
                ' These rebinds must follow db_Query so the lists match the loaded pid. pgid is
                ' filtered by pid, then gid by both pid and the now-current pgid.
                condition = "pid=" & QuoteValue(pid.iValue)
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", condition, "porder asc"), True)
                condition = "pid=" & QuoteValue(pid.iValue) & " and " & "pgid=" & QuoteValue(pgid.iValue)
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", condition, "gid desc"), True)

                Dim dtexp As DataTable
                ' The display-type choices depend on the codeft value just loaded into Panel1; the
                ' saved displaytype column from row is passed as the value to select.
                dtexp = GetDisplayTypeData(codeft.iValue)
                displaytype.DataBind(dtexp.DefaultView, False, iItemType.ItemIsString, If(row Is Nothing, Nothing, row.Item("displaytype")))
                dtexp.Dispose()

                dtexp = GetDisplayTypeData(codeftg.iValue)
                displaytypeg.DataBind(dtexp.DefaultView, False, iItemType.ItemIsString, If(row Is Nothing, Nothing, row.Item("displaytypeg")))
                dtexp.Dispose()

                ' Saved so a later npg=newload request can restore the same three selections.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue
                If codeftg.iValue = "11" Or codeftg.iValue = "16" Then
                    setjavascript.Key = "gen01fieldf_detailset"
                End If
            Else
                ' Unlike the load branch, this filters gid by pgid alone and sorts it ascending;
                ' the session values are passed to preselect the items.
                pid.iValue = Session("gen01_pid")
                condition = "pid=" & QuoteValue(pid.iValue)
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", condition, "porder asc"), True, iItemType.ItemIsString, Session("gen01_pgid"))
                condition = "pgid=" & QuoteValue(pgid.iValue)
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", condition, "gid asc"), True, iItemType.ItemIsString, Session("gen01_gid"))
            End If

            ' Page type "12" relabels the IsPrint checkbox; every other type, including an unknown
            ' one, uses the export label.
            If ModularService.GetPageType(pgid.iValue) = "12" Then
                IsPrint.Text = iMessage.GetString("gen01fieldg_isdisplaytreeview")
            Else
                IsPrint.Text = iMessage.GetString("gen01fieldg_isexport")
            End If
        End If
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' gid is rebound from whatever pgid holds after its own rebind, so the two lists stay
        ' consistent with the new pid.
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid=" & QuoteValue(pid.iValue), "porder asc"), True)
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid=" & QuoteValue(pgid.iValue), "gid desc"), True)
        ' AndAlso skips the page-type lookup when the chosen pid has no apmodel rows and pgid is
        ' empty.
        If pgid.iValue <> "" AndAlso ModularService.GetPageType(pgid.iValue) = "12" Then
            IsPrint.Text = iMessage.GetString("gen01fieldg_isdisplaytreeview")
        Else
            IsPrint.Text = iMessage.GetString("gen01fieldg_isexport")
        End If
    End Sub
    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid=" & QuoteValue(pgid.iValue), "gid desc"), True)
        If pgid.iValue <> "" AndAlso ModularService.GetPageType(pgid.iValue) = "12" Then
            IsPrint.Text = iMessage.GetString("gen01fieldg_isdisplaytreeview")
        Else
            IsPrint.Text = iMessage.GetString("gen01fieldg_isexport")
        End If
    End Sub
    ''' <summary>
    ''' The list is rebuilt with no preselected value, so a previous display type is not kept when
    ''' codeft changes.
    ''' </summary>
    Private Sub codeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles codeft.SelectedIndexChanged
        Dim dtexp As DataTable
        dtexp = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = dtexp
        displaytype.DataBind()
        dtexp.Dispose()
    End Sub

    Private Sub codeftg_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles codeftg.SelectedIndexChanged
        Dim dtexp As DataTable
        dtexp = GetDisplayTypeData(codeftg.iValue)
        displaytypeg.DataSource = dtexp
        displaytypeg.DataBind()
        dtexp.Dispose()
    End Sub
    ''' <summary>
    ''' Builds an in-memory Name/ID table for the display-type lists. Code "02" yields six two-state
    ''' formats (for example Name "Y/N", ID "YN"). Codes "11" and "12" yield onlytext, onlyvalue and
    ''' textandvalue. Any other code, including empty, returns the two columns with no rows, which
    ''' leaves the list empty.
    ''' </summary>
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        Dim row As DataRow
        Select Case codeft
            Case "02"
                row = dt.NewRow()
                row("Name") = "1/0"
                row("ID") = "10"
                dt.Rows.Add(row)
                row = dt.NewRow()
                row("Name") = "Y/N"
                row("ID") = "YN"
                dt.Rows.Add(row)

                row = dt.NewRow()
                row("Name") = "Yes/No"
                row("ID") = "YesNo"
                dt.Rows.Add(row)

                row = dt.NewRow()
                row("Name") = "On/Off"
                row("ID") = "OnOff"
                dt.Rows.Add(row)

                row = dt.NewRow()
                row("Name") = "True/False"
                row("ID") = "TF"
                dt.Rows.Add(row)

                row = dt.NewRow()
                row("Name") = "Open/Close"
                row("ID") = "OpenClose"
                dt.Rows.Add(row)
            Case "11", "12"
                row = dt.NewRow()
                row("Name") = "OnlyText"
                row("ID") = "onlytext"
                dt.Rows.Add(row)

                row = dt.NewRow()
                row("Name") = "OnlyValue"
                row("ID") = "onlyvalue"
                dt.Rows.Add(row)

                row = dt.NewRow()
                row("Name") = "TextAndValue"
                row("ID") = "textandvalue"
                dt.Rows.Add(row)
        End Select

        Return dt
    End Function
    ''' <summary>
    ''' Wraps the value in single quotes and doubles any embedded quote so it reads as one literal
    ''' in a filter condition; for example a'b becomes 'a''b'. Nothing becomes the empty literal ''.
    ''' </summary>
    Private Shared Function QuoteValue(ByVal value As String) As String
        If value Is Nothing Then
            Return "''"
        End If
        Return "'" & value.Replace("'", "''") & "'"
    End Function
    ''' <summary>
    ''' Save branches on the current page mode. A successful insert switches to Edit and records the
    ''' chosen keys in session. A failed insert stays in Add so the user can retry.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick

        Select Case btn.ButtonID
            Case iButtonID.Save ' Save Button
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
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

            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' The target page name is built from DataSchema, so the schema name must match
                    ' this page's file name.
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
        End Select

    End Sub
    ''' <summary>
    ''' Always runs an update, whatever btn.PgMode is, unlike the toolbar Save.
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
