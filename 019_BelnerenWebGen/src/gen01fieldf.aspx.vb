' Edits one field-definition record that sits under cascading selections of process, model and
' group. Page_Load fills the pid → pgid → gid lists, loads the record through db_Query and stores
' the chosen keys in Session. A request with npg=newload skips the query and restores those keys
' from Session instead. The selection handlers rebind the child lists, and codeft decides which
' options displaytype offers. The toolbar inserts, updates or deletes depending on page mode,
' while btnSave always updates.
Option Explicit On
Imports System.Data
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls.TypeDefine
Imports Belneren.Web.Business
Partial Public Class gen01fieldf
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These lines sit outside the postback check, so the database type and both captions are
        ' set again on every round trip.
        databasetype.iValue = ConfigurationManager.AppSettings("DatabaseType").ToLower
        IsDisplay.Text = iMessage.GetString("gen01fieldg_IsDisplay")
        Me.isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")
        If Not Page.IsPostBack Then
            Dim strWhere As String, dr As DataRow
            btn.DataSchema = "gen01fieldf"
            ' DataSchema is set before the rights check. It is reused as the schema for every data
            ' call and as the page name in the delete transfer.
            AccessRight.SetUserRight(btn)

            Me.pagetype.iValue = Request("pagetype")
            strWhere = "pid<>'GEN'"
            Me.pid.DataBind(iXmlProvider.GetDataView("approcess", strWhere, "porder asc"), True)
            ' The delete path transfers back with npg=newload. In that case no record is queried
            ' and the previous selection comes from Session.
            If Request.QueryString("npg") <> "newload" Then
                ' Indexing items 0 to 5 assumes the list declares at least six items; a shorter
                ' list would throw here.
                CType(excludetype, iDropDownList).Items(0).Text = iMessage.GetString("excludetype_0")
                CType(excludetype, iDropDownList).Items(1).Text = iMessage.GetString("excludetype_1")
                CType(excludetype, iDropDownList).Items(2).Text = iMessage.GetString("excludetype_2")
                CType(excludetype, iDropDownList).Items(3).Text = iMessage.GetString("excludetype_3")
                CType(excludetype, iDropDownList).Items(4).Text = iMessage.GetString("excludetype_4")
                CType(excludetype, iDropDownList).Items(5).Text = iMessage.GetString("excludetype_5")


                Dim dt As DataTable
                Try
                    ' On failure the message is shown and dr stays Nothing, so displaytype below
                    ' is bound without a preselected value.
                    dr = iXmlProcess.db_Query(Me.Panel1, btn.DataSchema, Me.Request.QueryString)
                Catch ex As Exception
                    btn.MsgBox(ex.Message)
                End Try


                ' pgid and gid are bound after the query so that their filters read the current
                ' pid and pgid values. FilterValue keeps a quote in a key from breaking the filter
                ' string.
                strWhere = "pid='" & FilterValue(Me.pid.iValue) & "'"

                Me.pgid.DataBind(iXmlProvider.GetDataView("apmodel", strWhere, "porder asc"), True)

                ' This branch filters gid on both pid and pgid and sorts descending. The newload
                ' branch filters on pgid alone and sorts ascending.
                strWhere = "pid='" & FilterValue(Me.pid.iValue) & "' and pgid='" & FilterValue(Me.pgid.iValue) & "'"
                Me.gid.DataBind(iXmlProvider.GetDataView("apmodelg", strWhere, "gid desc"), True)


                ' The displaytype options depend on codeft. When a record was loaded, its stored
                ' displaytype is passed as the value to select.
                dt = GetDisplayTypeData(codeft.iValue)
                Me.displaytype.DataBind(dt.DefaultView, False, , If(dr Is Nothing, Nothing, dr("displaytype")))
                dt.Dispose()

                ' The current selection is saved so that a later newload request can rebuild the
                ' same lists.
                Session("gen01_pid") = Me.pid.iValue
                Session("gen01_pgid") = Me.pgid.iValue
                Session("gen01_gid") = Me.gid.iValue
                ' Only field type codes "11" and "16" set this script key.
                If Me.codeft.iValue = "11" Or Me.codeft.iValue = "16" Then
                    Me.setjavascript.Key = "gen01fieldf_detailset"
                End If

            Else
                Me.pid.iValue = Session("gen01_pid")
                strWhere = "pid='" & FilterValue(Me.pid.iValue) & "'"
                ' pid comes from Session and is not rebound as a list here. pgid and gid are bound
                ' with their saved values passed in for selection.
                Me.pgid.DataBind(iXmlProvider.GetDataView("apmodel", strWhere, "porder asc"), True, , Session("gen01_pgid"))

                strWhere = "pgid='" & FilterValue(Me.pgid.iValue) & "'"
                Me.gid.DataBind(iXmlProvider.GetDataView("apmodelg", strWhere, "gid asc"), True, , Session("gen01_gid"))
            End If
        End If
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Me.pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & FilterValue(Me.pid.iValue) & "'", "porder asc"), True)
        ' Rebinding pgid does not raise its own change event, so the handler is called directly to
        ' keep gid consistent with the new pgid list.
        pgid_SelectedIndexChanged(sender, e)
    End Sub


    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        Me.gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid='" & FilterValue(Me.pgid.iValue) & "'", "gid desc"), True)
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted filter literal, for example O'Neil
    ''' becomes O''Neil. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function FilterValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rebinds displaytype from the new code. Any earlier choice is not carried over.
    ''' </summary>
    Private Sub codeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles codeft.SelectedIndexChanged
        Dim dt As DataTable = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = dt
        displaytype.DataBind()
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a two-column table where Name is shown and ID is stored. Code "02" yields six rows,
    ''' "11" and "12" yield three, and "04" yields two. Any other code returns an empty table,
    ''' leaving displaytype with no options.
    ''' </summary>
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        Dim Table As New DataTable, ft_row As DataRow
        Table.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        Table.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        Dim rbl As iRadioButtonList
        Select Case codeft
            Case "02" '勾選
                ft_row = Table.NewRow : ft_row("Name") = "1/0" : ft_row("ID") = "10" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "Y/N" : ft_row("ID") = "YN" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "Yes/No" : ft_row("ID") = "YesNo" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "On/Off" : ft_row("ID") = "OnOff" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "True/False" : ft_row("ID") = "TF" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "Open/Close" : ft_row("ID") = "OpenClose" : Table.Rows.Add(ft_row)

            Case "11", "12" '下拉,RadioButton
                ft_row = Table.NewRow : ft_row("Name") = "OnlyText" : ft_row("ID") = "onlytext" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "OnlyValue" : ft_row("ID") = "onlyvalue" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "TextAndValue" : ft_row("ID") = "textandvalue" : Table.Rows.Add(ft_row)
                rbl = New iRadioButtonList
                rbl.RepeatDirection = RepeatDirection.Vertical

            Case "04" '按鈕
                ' Horizontal is stored as an empty ID and Vertical as "v".
                ft_row = Table.NewRow : ft_row("Name") = "Horizontal" : ft_row("ID") = "" : Table.Rows.Add(ft_row)
                ft_row = Table.NewRow : ft_row("Name") = "Vertical" : ft_row("ID") = "v" : Table.Rows.Add(ft_row)


        End Select
        Return Table
    End Function

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save
                ' After a successful insert the toolbar switches to Edit mode and the new keys go
                ' to Session. On failure the page stays in Add mode, so the user can retry the
                ' insert.
                If btn.PgMode = PageMode.Add Then
                    Try
                        Belneren.Web.DataAccess.iXmlProcess.db_Insert(Me.Panel1, btn.DataSchema)

                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        Session("gen01_pid") = Me.pid.iValue
                        Session("gen01_pgid") = Me.pgid.iValue
                        Session("gen01_gid") = Me.gid.iValue
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                    End Try
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        Belneren.Web.DataAccess.iXmlProcess.db_Update(Me.Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                    End Try

                End If
            Case iButtonID.ConfirmDel
                Try
                    Belneren.Web.DataAccess.iXmlProcess.db_Delete(Me.Panel1, btn.DataSchema)
                    ' The transfer reloads this same page with npg=newload, so Page_Load restores
                    ' the lists from Session rather than querying the deleted record.
                    Server.Transfer(btn.DataSchema + ".aspx?npg=newload")

                Catch ex As System.Threading.ThreadAbortException
                    ' The transfer ends the request by aborting its thread: the delete went through.
                    Throw
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' This handler updates whatever the page mode is, unlike the toolbar Save, which inserts when
    ''' in Add mode.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            Belneren.Web.DataAccess.iXmlProcess.db_Update(Me.Panel1, btn.DataSchema)
            btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
        Catch ex As Exception
            btn.MsgBox(ex.Message, PageMode.Edit)
        End Try
    End Sub
End Class
