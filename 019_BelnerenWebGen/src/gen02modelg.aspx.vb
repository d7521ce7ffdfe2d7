' Edits one record of the gen02modelg schema bound to Panel1, and lets the user assign columns of
' the table named in tbname to apfield entries for the current gid. Page_Load loads the record, or
' on npg=newload restores pid and pgid from session, and binds the pgid list from the chosen pid.
' It then fills two pairs of lists: unassigned text-like columns against apfield rows with
' isquery='1', and unassigned numeric columns against rows with isquery='0'. Saving writes the
' record first, then apfieldSave applies the deletions and selections posted in hidden fields and
' rebinds the lists. The session keys gen01_pid, gen01_pgid and gen01_gid carry the identifiers
' across the newload transfer.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Business
Imports Belneren.Web.Gen.Business

Partial Public Class gen02modelg
    Inherits System.Web.UI.Page

#Region "/// Web Form Designer Generated Code ///"
    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()

    End Sub

    Protected Sub Page_Init(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lists are bound only on the first request; postbacks keep control state and are handled
        ' by the event handlers below.
        If Not IsPostBack Then
            ' DataSchema is the schema name passed to every iXmlProcess call on this page, and
            ' also the page the delete branch transfers to.
            btn.DataSchema = "gen02modelg"

            ' Default ToolBar right
            AccessRight.SetUserRight(btn)

            Dim criteria As String = ""
            ' An empty criteria binds every approcess row, ordered by porder.
            pid.DataBind(iXmlProvider.GetDataView("approcess", criteria, "porder asc"), True)
            ' npg=newload is the value the delete branch transfers with; any other request loads
            ' an existing record from the query string keys.
            If Request.QueryString("npg") <> "newload" Then
                Dim lst As DataRow
                Try
                    ' db_Query fills Panel1's controls and returns the row; its pgid is read from
                    ' the row because pgid's list depends on pid and must be bound before a value
                    ' can be selected.
                    lst = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                Catch ex As Exception
                    ' On failure only the message is shown, so pgid and all four field lists stay
                    ' unbound.
                    btn.MsgBox(ex.Message, PageMode.NoSet)
                    Exit Sub
                End Try

                ' pid now holds the loaded value, so the model list is restricted to that process.
                criteria = "pid='" & FilterLiteral(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", criteria, "porder asc"), True, iItemType.ItemIsString, CStr(lst("pgid")))
                pid.ReadOnly = True
                pgid.ReadOnly = True
                otbname.Text = tbname.iValue
                ' Stored so that a later newload request can restore the same process and model.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue
                ' Both list pairs depend on tbname and gid, which db_Query has just filled.
                BindDropDownField1()
                BindDropDownField2()
            Else
                ' Only pid and pgid are restored here; gid is not restored and the field lists are
                ' not bound.
                pid.iValue = CStr(Session("gen01_pid"))
                criteria = "pid='" & FilterLiteral(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", criteria, "porder asc"), True, iItemType.ItemIsString, CStr(Session("gen01_pgid")))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted row-filter literal, and Nothing
    ''' becomes an empty string; for example O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function FilterLiteral(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    Private Sub reloadg()
        Dim scriptStr As String
        Dim strg As String = Request("parentg")
        ' The frame reload happens only when the page was opened with parentg=genw_fieldg.
        If strg = "genw_fieldg" Then
            scriptStr = "<script language='javascript'>" & vbCrLf
            ' Each value is URL-escaped for the query string, then JavaScript-escaped because it
            ' sits inside a single-quoted script string.
            scriptStr &= "parent.frames.leftw.document.location.href='genw_fieldg.aspx?pid=" & System.Web.HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(If(pid.iValue, ""))) & "&pgid=" & System.Web.HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(If(pgid.iValue, ""))) & "';" & vbCrLf
            scriptStr &= "</script>" & vbCrLf
            ' The key differs from "closed" so both startup scripts can be registered in the same
            ' response.
            Me.Page.ClientScript.RegisterStartupScript(GetType(String), "reloadrole", scriptStr)
        End If
    End Sub

    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim criteria As String = "pid='" & FilterLiteral(pid.iValue) & "'"
        ' No selected value is passed, so changing the process drops the previous model choice.
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", criteria, "porder asc"), True, iItemType.ItemIsString)
    End Sub

    ''' <summary>
    ''' Fills fid1 with String, Boolean and Char columns of tbname's table and fid2 with apfield
    ''' rows for gid having isquery='1' and codeft other than '06'.
    ''' </summary>
    Private Sub BindDropDownField1()
        fid1.Items.Clear()
        Dim dr As DataRow
        Dim dtSum As DataTable, dtSch As DataTable
        Dim objDb As BaseDataProvider = DbSelector.GetDbClass()
        Try
            ' Only the column schema is read; any exception exits with fid1 empty, since it was
            ' cleared above, and fid2 left as it was.
            dtSch = objDb.GetDataTableSchemaOnly(tbname.iValue)
        Catch exDb As Exception
            Dim sqlExp As SqlException = TryCast(exDb.InnerException, SqlException)
            If sqlExp IsNot Nothing AndAlso sqlExp.Number = 208 Then
            End If
            Exit Sub
        End Try
        dtSum = New DataTable
        dtSum.Columns.Add(New DataColumn("fid", GetType(System.String)))
        dtSum.Columns.Add(New DataColumn("fname", GetType(System.String)))
        ' A Nothing result selects the second branch, where columns are listed without checking
        ' apfield.
        Dim dvlist As DataView = iXmlProvider.GetDataView("apfield", "gid='" & FilterLiteral(gid.iValue) & "' and codeft<>'06' and isquery='1'", "porder asc")
        If Not dvlist Is Nothing Then
            Dim keys(1) As Object
            For Each dc As DataColumn In dtSch.Columns
                keys(0) = dc.ColumnName
                keys(1) = gid.iValue
                ' A column is offered only when no apfield record keyed by column name and gid
                ' exists, so an assigned column does not appear in both lists.
                If iXmlProvider.SelectSingleRecord("apfield", keys) Is Nothing Then
                    Select Case dc.DataType.ToString
                        Case "System.String", "System.Boolean", "System.Char"
                            dr = dtSum.NewRow
                            dr(0) = dc.ColumnName
                            dr(1) = Business.AddApmodeg.GetFieldName(dc.ColumnName, tbname.iValue)
                            dtSum.Rows.Add(dr)
                    End Select
                End If
            Next
        Else
            ' Here every matching column is listed, with its column name appended to the label.
            For Each dc As DataColumn In dtSch.Columns
                Select Case dc.DataType.ToString
                    Case "System.String", "System.Boolean", "System.Char"
                        dr = dtSum.NewRow
                        dr(0) = dc.ColumnName
                        dr(1) = Business.AddApmodeg.GetFieldName(dc.ColumnName, tbname.iValue) & "(" & dc.ColumnName & ")"
                        dtSum.Rows.Add(dr)
                End Select
            Next
        End If
        fid1.DataSource = New DataView(dtSum)
        fid1.DataBind()
        ' Setting -1 leaves nothing selected after each rebind.
        fid1.SelectedIndex = -1
        If dvlist Is Nothing Then
            fid2.Items.Clear()
        Else
            fid2.DataSource = dvlist
            fid2.DataBind()
            fid2.SelectedIndex = -1
            For Each itm As ListItem In fid2.Items
                ' The field id is appended to each label, so a label Amount with value amt shows
                ' as Amount(amt).
                itm.Text &= "(" & itm.Value & ")"
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works like BindDropDownField1 but for numeric columns into fid3 and isquery='0' rows into
    ''' fid4; the column-name suffix is added in the apfield branch instead of the other one, and
    ''' fid4 labels are left as bound.
    ''' </summary>
    Private Sub BindDropDownField2()
        fid3.Items.Clear()
        Dim dr As DataRow
        Dim dtSum As DataTable, dtSch As DataTable
        Dim objDb As BaseDataProvider = DbSelector.GetDbClass()
        Try
            dtSch = objDb.GetDataTableSchemaOnly(tbname.iValue)
        Catch exDb As Exception
            Dim sqlExp As SqlException = TryCast(exDb.InnerException, SqlException)
            If sqlExp IsNot Nothing AndAlso sqlExp.Number = 208 Then
            End If
            Exit Sub
        End Try
        dtSum = New DataTable
        dtSum.Columns.Add(New DataColumn("fid", GetType(System.String)))
        dtSum.Columns.Add(New DataColumn("fname", GetType(System.String)))
        Dim dvlist As DataView = iXmlProvider.GetDataView("apfield", "gid='" & FilterLiteral(gid.iValue) & "' and codeft<>'06' and isquery='0'", "porder asc")
        If Not dvlist Is Nothing Then
            Dim keys(1) As Object
            For Each dc As DataColumn In dtSch.Columns
                keys(0) = dc.ColumnName
                keys(1) = gid.iValue
                If iXmlProvider.SelectSingleRecord("apfield", keys) Is Nothing Then
                    Select Case dc.DataType.ToString
                        ' The type is matched by its full name, so a column of any type not listed
                        ' in either method, such as DateTime, appears in neither pair.
                        Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                            dr = dtSum.NewRow
                            dr(0) = dc.ColumnName
                            dr(1) = Business.AddApmodeg.GetFieldName(dc.ColumnName, tbname.iValue) & "(" & dc.ColumnName & ")"
                            dtSum.Rows.Add(dr)
                    End Select
                End If
            Next
        Else
            For Each dc As DataColumn In dtSch.Columns
                Select Case dc.DataType.ToString
                    Case "System.Decimal", "System.Double", "System.Single", "System.Byte", "System.Int16", "System.Int32", "System.Int64"
                        dr = dtSum.NewRow
                        dr(0) = dc.ColumnName
                        dr(1) = Business.AddApmodeg.GetFieldName(dc.ColumnName, tbname.iValue)
                        dtSum.Rows.Add(dr)
                End Select
            Next
        End If
        fid3.DataSource = New DataView(dtSum)
        fid3.DataBind()
        fid3.SelectedIndex = -1
        If dvlist Is Nothing Then
            fid4.Items.Clear()
        Else
            fid4.DataSource = dvlist
            fid4.DataBind()
            fid4.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Applies the list edits made on the client: deletions first, then selections, then both pairs
    ''' are rebound to reflect what was saved.
    ''' </summary>
    Private Sub apfieldSave()
        Dim scriptStr As String
        Dim mszMsg As String

        Const sep As String = ","
        Dim arrID As String()
        If DeletedID1.Value.Trim <> "" Then
            ' Each comma-separated piece, including an empty one from a doubled or trailing comma,
            ' is used as a field key paired with gid.
            arrID = Split(DeletedID1.Value, sep)
            Dim keys(1) As Object
            For Each tmp As String In arrID
                keys(0) = tmp
                keys(1) = gid.iValue
                iXmlProvider.DeleteRecord("apfield", keys)
            Next
        End If
        If DeletedID2.Value.Trim <> "" Then
            arrID = Split(DeletedID2.Value, sep)
            Dim keys(1) As Object
            For Each tmp As String In arrID
                keys(0) = tmp
                keys(1) = gid.iValue
                iXmlProvider.DeleteRecord("apfield", keys)
            Next
        End If
        scriptStr = ""
        If selectedValue1.Value.Trim <> "" Then
            ' The last argument is "1" for the first pair and "2" for the second; a non-empty
            ' return is shown as an error message.
            mszMsg = Business.AddApmodeg.apfieldSaveSel(pid.iValue, pgid.iValue, gid.iValue, tbname.iValue, selectedValue1.Value.Split(","c), "1")
            If mszMsg <> "" Then
                scriptStr &= "<script language=javascript>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(mszMsg) & "')" & "</script>"
            Else
                scriptStr &= "<script language=javascript>" & vbCrLf
                ' On success the dialog window closes with an empty return value.
                scriptStr &= "  window.returnValue='';" & vbCrLf
                scriptStr &= "  window.close();" & vbCrLf
                scriptStr &= "</script>" & vbCrLf
            End If
            ' The keys errscript and errscript2 differ, so both blocks are emitted when both
            ' selections are posted, and a failure in one does not stop the other.
            Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "errscript", scriptStr)
        End If

        If selectedValue2.Value.Trim <> "" Then
            scriptStr = ""

            mszMsg = Business.AddApmodeg.apfieldSaveSel(pid.iValue, pgid.iValue, gid.iValue, tbname.iValue, selectedValue2.Value.Split(","c), "2")
            If mszMsg <> "" Then
                scriptStr &= "<script language=javascript>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(mszMsg) & "')" & "</script>"
            Else
                scriptStr &= "<script language=javascript>" & vbCrLf
                scriptStr &= "  window.returnValue='';" & vbCrLf
                scriptStr &= "  window.close();" & vbCrLf
                scriptStr &= "</script>" & vbCrLf
            End If
            Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "errscript2", scriptStr)
        End If
        BindDropDownField1()
        BindDropDownField2()
    End Sub

    ''' <summary>
    ''' A new table name changes which columns exist, so both pairs are rebuilt.
    ''' </summary>
    Private Sub tbname_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbname.TextChanged
        BindDropDownField1()
        BindDropDownField2()
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Dim scriptStr As String

        Select Case btn.ButtonID
            Case iButtonID.Save
                ' The second argument to MsgBox is the mode the toolbar is left in, so a
                ' successful insert switches the page to Edit.
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                        ' Exiting on failure skips apfieldSave and both frame-reload scripts.
                        Exit Sub
                    End Try
                    ' The session identifiers are updated only after a successful insert.
                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue
                    Session("gen01_gid") = gid.iValue
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                        Exit Sub
                    End Try
                End If
                ' Field assignments are saved in both modes, after the model row has been saved.
                apfieldSave()

            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' Server.Transfer ends the current request, so the scripts below are reached
                    ' in this branch only when the delete fails.
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
        End Select

        'script close action
        scriptStr = "<script language='javascript'>" & vbCrLf
        ' Runs for every button that did not exit early: if any parent frame is named right, the
        ' frame named left is sent to gen01Grid.aspx with npg=apfield.
        scriptStr &= "for(var i=0;i<parent.frames.length;i++){if(parent.frames(i).name=='right')"
        scriptStr &= "{parent.frames.left.document.location.href='gen01Grid.aspx?npg=apfield';}}" & vbCrLf
        scriptStr &= "</script>" & vbCrLf
        Me.Page.ClientScript.RegisterStartupScript(GetType(String), "closed", scriptStr)

        'reload the list in the parent frame
        reloadg()
    End Sub

    ''' <summary>
    ''' Always updates and never inserts, and calls apfieldSave even when the update fails.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            iXmlProcess.db_Update(Panel1, btn.DataSchema)
            btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
        Catch ex As Exception
            btn.MsgBox(ex.Message, PageMode.Edit)
        End Try
        apfieldSave()
    End Sub

End Class
