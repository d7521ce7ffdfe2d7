' Code-behind for a page that adds, edits and deletes one record of the "gen03field" schema, with
' iXmlProcess reading and writing the controls in Panel1. Three cascading lists are filled from
' the "approcess", "apmodel" and "apmodelg" views, and each is filtered by the values chosen in
' the lists above it: pid, then pgid, then gid. The display-type list is rebuilt from codeft. The
' chosen pid, pgid and gid are kept in Session under the gen01_ keys, so a request carrying
' npg=newload can restore them.
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Text
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.Business
Imports Belneren.Web.Modular
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess


Public Class gen03field
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The label texts and databasetype are set on every request, postbacks included, and the rest
    ''' runs only on the first request. Calling ToLower requires the DatabaseType app setting to
    ''' exist.
    ''' </summary>
    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        IsDisplay.Text = iMessage.GetString("gen01fieldg_IsDisplay")
        Isquery.Text = iMessage.GetString("gen01fieldg_Isquery")
        isdisplayqr.Text = iMessage.GetString("gen01fieldg_IsDisplay")
        isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")
        AllowNull.Text = iMessage.GetString("gen01fieldf_AllowNull")
        databasetype.iValue = System.Configuration.ConfigurationManager.AppSettings("DatabaseType").ToLower

        If IsPostBack = True Then
            Exit Sub
        End If

        btn.DataSchema = "gen03field"
        ' The rights are set after DataSchema, since both act on the same toolbar control.
        AccessRight.SetUserRight(btn)
        Dim SqlQuery As String = ""
        ' SqlQuery is still empty here, so every process is listed, ordered by porder.
        pid.DataBind(iXmlProvider.GetDataView("approcess", SqlQuery, "porder asc"), True)
        If Request.QueryString("npg") <> "newload" Then
            ' db_Query takes Panel1 and the query string and returns the record's row, which is
            ' used below for displaytype. The filters that follow read pid.iValue and pgid.iValue
            ' only after this call.
            Dim drw As System.Data.DataRow = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
            ' FilterLiteral doubles any quote in the value, so a'b becomes a''b inside the quoted
            ' literal.
            SqlQuery = "pid='" & FilterLiteral(pid.iValue) & "'"
            pgid.DataBind(iXmlProvider.GetDataView("apmodel", SqlQuery, "porder asc"), True)
            SqlQuery = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "'"
            gid.DataBind(iXmlProvider.GetDataView("apmodelg", SqlQuery, "gid desc"), True)
            ' The list must be rebound for the record's codeft before its displaytype value is
            ' assigned to it.
            Dim dt As DataTable = GetDisplayTypeData(codeft.iValue)
            displaytype.DataSource = dt
            displaytype.DataBind()
            dt.Dispose()
            displaytype.iValue = drw("displaytype")
            ' These keys let a later newload request show the same process, model and group.
            Session.Item("gen01_pid") = pid.iValue
            Session.Item("gen01_pgid") = pgid.iValue
            Session.Item("gen01_gid") = gid.iValue
        Else
            ' In the newload branch no record is loaded, so pid comes from Session. The stored
            ' pgid and gid are passed as the fourth DataBind argument.
            pid.iValue = Session.Item("gen01_pid")
            SqlQuery = "pid='" & FilterLiteral(pid.iValue) & "'"
            pgid.DataBind(iXmlProvider.GetDataView("apmodel", SqlQuery, "porder asc"), True, , Session.Item("gen01_pgid"))
            SqlQuery = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "'"
            gid.DataBind(iXmlProvider.GetDataView("apmodelg", SqlQuery, "gid asc"), True, , Session.Item("gen01_gid"))
        End If
    End Sub

    ''' <summary>
    ''' Changing pid rebinds pgid first, and then gid. The gid filter reads pgid.iValue after that
    ''' rebind.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim SqlQuery As String = "pid='" & FilterLiteral(pid.iValue) & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", SqlQuery, "porder asc"), True)
        SqlQuery = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SqlQuery, "gid desc"), True)
    End Sub

    ''' <summary>
    ''' Only gid depends on pgid, so pid and its list stay as they are.
    ''' </summary>
    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        Dim SqlQuery As String = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "'"
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", SqlQuery, "gid desc"), True)
    End Sub

    ''' <summary>
    ''' Convert.ToString turns Nothing into an empty string, so a missing value yields an empty
    ''' literal instead of an error.
    ''' </summary>
    Private Shared Function FilterLiteral(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' The list is rebuilt whenever codeft changes, so the display types offered always match the
    ''' current code.
    ''' </summary>
    Private Sub codeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles codeft.SelectedIndexChanged
        Dim dt As DataTable = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = dt
        displaytype.DataBind()
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a table with Name and ID columns. Code "02" gives six pairs, and "11" or "12" gives
    ''' three modes. Any other code, or Nothing, gives the columns with no rows. The caller binds
    ''' the table and then disposes it.
    ''' </summary>
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        Dim dt As DataTable
        Dim drw As DataRow
        dt = New DataTable
        dt.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        dt.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        Select Case codeft
            Case "02" '布爾選項
                drw = dt.NewRow
                drw.Item("Name") = "1/0"
                drw.Item("ID") = "10"
                dt.Rows.Add(drw)
                drw = dt.NewRow
                drw.Item("Name") = "Y/N"
                drw.Item("ID") = "YN"
                dt.Rows.Add(drw)
                drw = dt.NewRow
                drw.Item("Name") = "Yes/No"
                drw.Item("ID") = "YesNo"
                dt.Rows.Add(drw)
                drw = dt.NewRow
                drw.Item("Name") = "On/Off"
                drw.Item("ID") = "OnOff"
                dt.Rows.Add(drw)
                drw = dt.NewRow
                drw.Item("Name") = "True/False"
                drw.Item("ID") = "TF"
                dt.Rows.Add(drw)
                drw = dt.NewRow
                drw.Item("Name") = "Open/Close"
                drw.Item("ID") = "OpenClose"
                dt.Rows.Add(drw)
            Case "11", "12" 'DropDownList
                drw = dt.NewRow
                drw.Item("Name") = "OnlyText"
                drw.Item("ID") = "onlytext"
                dt.Rows.Add(drw)
                drw = dt.NewRow
                drw.Item("Name") = "OnlyValue"
                drw.Item("ID") = "onlyvalue"
                dt.Rows.Add(drw)
                drw = dt.NewRow
                drw.Item("Name") = "TextAndValue"
                drw.Item("ID") = "textandvalue"
                dt.Rows.Add(drw)
        End Select
        Return dt
    End Function

    ''' <summary>
    ''' On a successful Add save, MsgBox is given PageMode.Edit and the selections are stored for
    ''' newload. A failed save keeps the current mode and shows the exception text.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save
                If btn.PgMode = PageMode.Add Then
                    Try
                        Call iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        Session.Item("gen01_pid") = pid.iValue
                        Session.Item("gen01_pgid") = pgid.iValue
                        Session.Item("gen01_gid") = gid.iValue
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        Call iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try
                End If
            ' After the delete, the page transfers to itself with npg=newload, which restores the
            ' lists from Session.
            Case iButtonID.ConfirmDel
                Try
                    Call iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
        End Select
    End Sub
End Class
