' Edits one field record of the "gen01fieldg" schema, which is placed under a process, model and
' group picked through the cascading lists pid, pgid and gid, each filled from XML data views. On
' the first request the page either loads an existing record from the query string or, after a
' delete sends it back with npg=newload, restores the last picks from session. Toolbar Save
' inserts or updates based on the page mode, and Delete sends the page back in newload mode.
' Session keys gen01_pid, gen01_pgid and gen01_gid carry the picks between these requests.
Imports System.Data
Imports System.Text
Imports System.Configuration
Imports Belneren.Web.Utility
Imports Belneren.Web.CodeMapping
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Modular
Imports Belneren.Web.Business

Partial Public Class gen01fieldg
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Captions are set again on every request, but the lists are bound only on the first one; on
    ''' postbacks the SelectedIndexChanged handlers below rebind them.
    ''' </summary>
    Protected Sub Page_Load(ByVal ObjSender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        '/* 頁面多語處理 */
        Me.ishplink.Text = iMessage.GetString("gen01fieldg_ishplink")
        IsDisplay.Text = iMessage.GetString("gen01fieldg_isdisplaygrid")
        Me.Isquery.Text = iMessage.GetString("gen01fieldg_Isquery")
        isdisplayqr.Text = iMessage.GetString("gen01fieldg_IsDisplay")
        isblankD.Text = iMessage.GetString("gen01fieldg_isblankD")
        IsPrint.Text = iMessage.GetString("gen01fieldg_isexport")
        Me.AllowNull.Text = iMessage.GetString("gen01fieldf_AllowNull")

        ' Leaves the process whose pid is 'gen' out of the process list.
        Dim strFilter As String = "pid<>'gen'"

        '取出權器值
        databasetype.iValue = ConfigurationManager.AppSettings("DatabaseType").ToLower

        If IsPostBack = False Then

            btn.DataSchema = "gen01fieldg"
            AccessRight.SetUserRight(btn)

            ' Bind approcess..
            pid.DataBind(iXmlProvider.GetDataView("approcess", strFilter, "porder asc"), True)

            ' Any other value, including a missing npg, is treated as opening an existing record.
            If Request.QueryString("npg") <> "newload" Then
                '/* Change page is not grid mode.. */
                Dim drQuery As DataRow
                ' db_Query fills Panel1's controls, pid among them, from the query string, so the
                ' pgid and gid filters below read the loaded record's values and must run after
                ' it.
                Try
                    '/* Query... */
                    drQuery = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)

                    '/* apmodel */
                    strFilter = "pid='" & FilterLiteral(pid.iValue) & "'"
                    pgid.DataBind(iXmlProvider.GetDataView("apmodel", strFilter, "porder asc"), True)

                    '/* apmodelg */
                    strFilter = "pid='" & FilterLiteral(pid.iValue) & "' and pgid='" & FilterLiteral(pgid.iValue) & "'"
                    ' Uses pgid.iValue only after pgid has been rebound on the line above, so the
                    ' group list matches the chosen model.
                    gid.DataBind(iXmlProvider.GetDataView("apmodelg", strFilter, "gid desc"), True)

                    ' The displaytype options are built from codeft before its value is set, so
                    ' the stored value can match an item.
                    Dim tb As DataTable = GetDisplayTypeData(codeft.iValue)
                    displaytype.DataSource = tb
                    displaytype.DataBind()
                    tb.Dispose()

                    displaytype.iValue = CType(drQuery.Item("displaytype"), String)

                Catch ex As Exception
                    ' If db_Query returns Nothing, reading drQuery.Item throws and the error is
                    ' shown here.
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try

                ' These are written even after a failed query, so they hold whatever the lists
                ' show at this point.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue
            Else
                ' CStr of a missing session entry gives an empty string, so pid then matches
                ' nothing.
                pid.iValue = CStr(Session("gen01_pid"))

                '/* apmodel */
                strFilter = "pid='" & FilterLiteral(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", strFilter, "porder asc"), True, , CStr(Session("gen01_pgid")))

                '/* apmodelg */
                strFilter = "pgid='" & FilterLiteral(pgid.iValue) & "'"
                ' This filter uses only pgid and sorts ascending, while the record path above also
                ' filters by pid.
                gid.DataBind(iXmlProvider.GetDataView("apmodelg", strFilter, "gid asc"), True, , CStr(Session("gen01_gid")))

            End If

            Dim pagetype As String = DataAccess.ModularService.GetPageType(pgid.iValue)
            ' Page type "12" relabels the IsPrint box with the tree-view caption.
            ' pgid_SelectedIndexChanged repeats this check when the model changes.
            If pagetype = "12" Then
                IsPrint.Text = iMessage.GetString("gen01fieldg_isdisplaytreeview")
            Else
                IsPrint.Text = iMessage.GetString("gen01fieldg_isexport")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebinds pgid for the new process, then gid from pgid's new value, so both lower lists follow
    ''' the top one.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged

        '/* apmodel */
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & FilterLiteral(pid.iValue) & "'", "porder asc"), True)
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid='" & FilterLiteral(pgid.iValue) & "'", "gid desc"), True)

    End Sub

    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged

        Dim pagetype As String = DataAccess.ModularService.GetPageType(pgid.iValue)
        If pagetype = "12" Then
            IsPrint.Text = iMessage.GetString("gen01fieldg_isdisplaytreeview")
        Else
            IsPrint.Text = iMessage.GetString("gen01fieldg_isexport")
        End If

        '/* apmodelg */
        gid.DataBind(iXmlProvider.GetDataView("apmodelg", "pgid='" & FilterLiteral(pgid.iValue) & "'", "gid desc"), True)

    End Sub

    ''' <summary>
    ''' Rebuilds the displaytype options whenever the code format changes.
    ''' </summary>
    Private Sub codeft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles codeft.SelectedIndexChanged
        Dim tb As DataTable = GetDisplayTypeData(codeft.iValue)
        displaytype.DataSource = tb
        displaytype.DataBind()
        tb.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a Name/ID table for displaytype. "02" gives six two-state formats, "11" or "12"
    ''' gives three text/value choices, and any other code gives an empty table that has the
    ''' columns. For example, "12" gives the rows onlytext, onlyvalue and textandvalue.
    ''' </summary>
    Private Function GetDisplayTypeData(ByVal codeft As String) As DataTable
        Dim tb As New DataTable
        tb.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        tb.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))

        Dim dr As DataRow
        Select Case codeft
            Case "02"
                dr = tb.NewRow
                dr("Name") = "1/0" : dr("ID") = "10" : tb.Rows.Add(dr)

                dr = tb.NewRow
                dr("Name") = "Y/N" : dr("ID") = "YN" : tb.Rows.Add(dr)

                dr = tb.NewRow
                dr("Name") = "Yes/No" : dr("ID") = "YesNo" : tb.Rows.Add(dr)

                dr = tb.NewRow
                dr("Name") = "On/Off" : dr("ID") = "OnOff" : tb.Rows.Add(dr)

                dr = tb.NewRow
                dr("Name") = "True/False" : dr("ID") = "TF" : tb.Rows.Add(dr)

                dr = tb.NewRow
                dr("Name") = "Open/Close" : dr("ID") = "OpenClose" : tb.Rows.Add(dr)

                Exit Select

            Case "11", "12"
                dr = tb.NewRow
                dr("Name") = "OnlyText" : dr("ID") = "onlytext" : tb.Rows.Add(dr)

                dr = tb.NewRow
                dr("Name") = "OnlyValue" : dr("ID") = "onlyvalue" : tb.Rows.Add(dr)

                dr = tb.NewRow
                dr("Name") = "TextAndValue" : dr("ID") = "textandvalue" : tb.Rows.Add(dr)

                Exit Select

        End Select

        Return tb

    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted DataView filter literal: O'Neil
    ''' becomes O''Neil. Nothing becomes an empty string.
    ''' </summary>
    Private Function FilterLiteral(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick

        Select Case btn.ButtonID
            Case iButtonID.Save
                ' In Add mode the record is inserted and the page switches to Edit mode. Session
                ' is updated only after a successful insert, so a later newload restores this
                ' record's picks.
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)

                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)

                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue
                    Catch ex As Exception
                        ' On failure the page stays in Add mode, so the next Save tries an insert
                        ' again.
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
                    ' Reopens this page in newload mode, which rebuilds the lists from the session
                    ' picks.
                    Server.Transfer(btn.DataSchema + ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Always updates, whatever the page mode.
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
