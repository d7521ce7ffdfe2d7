Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.Business
Imports System.IO
Imports System.Text
Imports Belneren.Web.Modular
Imports Belneren.Web.Gen.Business

Partial Public Class gen08modelg
    Inherits System.Web.UI.Page
    Public CurPgid As String = ""
    ''' <summary>
    ''' On the first request only, binds the pid list and then either loads the record named by the
    ''' query string or, when npg=newload, restores pid and pgid from the gen01_* session keys that
    ''' this page writes after loading or inserting a record.
    ''' </summary>
    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim drSelect As System.Data.DataRow = Nothing
        If Not IsPostBack Then
            ' The schema name is set first because db_Query and the toolbar handler below pass
            ' btn.DataSchema as the schema to read and write.
            btn.DataSchema = "gen08modelg"
            AccessRight.SetUserRight(btn)

            Dim sql As String = String.Empty
            formtype.iValue = "b"

            ' An empty filter binds every approcess row, ordered by porder.
            sql = ""
            pid.DataBind(iXmlProvider.GetDataView("approcess", sql, "porder asc"), True)

            ' npg=newload is the request that the delete branch transfers to; any other first
            ' request treats the query string as the key of an existing record.
            If Request.QueryString("npg") <> "newload" Then
                Try
                    ' pid, gid and tbname are read right after this call, so the dependent lists
                    ' rely on the values it leaves in the Panel1 controls; on failure the message
                    ' is shown and the rest of the load is skipped.
                    drSelect = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                Catch ex As Exception
                    btn.MsgBox(ex.Message)
                    Exit Sub
                End Try
                ' FilterValue doubles single quotes, so a pid of O'K becomes the filter
                ' pid='O''K'.
                sql = "pid='" & FilterValue(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sql, "porder asc"), True, , drSelect("pgid"))

                ' The current gid is excluded from the parentpage candidates; any error while
                ' binding is ignored and the load continues.
                sql = "pgid='" & FilterValue(drSelect("pgid")) & "' and gid<>'" & FilterValue(gid.iValue) & "'"
                Try
                    parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", sql, "gid asc"), True, , drSelect("gid"))
                Catch ex As Exception
                End Try
                ' pid and pgid cannot be changed once an existing record is loaded.
                pid.ReadOnly = True
                pgid.ReadOnly = True
                otbname.Text = tbname.iValue

                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue

                ' Needs gid and allfields already filled by db_Query.
                BindDropDownField()
            Else
                ' After a delete, the pid and pgid of the previous record are reused, and
                ' parentpage is bound with no preselected value.
                pid.iValue = Session("gen01_pid")
                sql = "pid='" & FilterValue(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sql, "porder asc"), True, , Session("gen01_pgid"))
                sql = "pgid='" & FilterValue(Session("gen01_pgid")) & "' and gid<>'" & FilterValue(gid.iValue) & "'"
                Try
                    parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", sql, "gid asc"), True)
                Catch ex As Exception
                End Try
            End If
        End If
        ' Runs on postbacks too, so CurPgid follows the currently selected pgid through the codept
        ' column of its model row.
        CurPgid = DataAccess.ModularService.GetApModel(pgid.iValue)("codept")
    End Sub
    ''' <summary>
    ''' Only the genw_fieldg caller gets a script that reloads the leftw frame; the other three
    ''' caller names produce nothing.
    ''' </summary>
    Private Sub reloadg()
        Dim script As String
        Dim parentg As String = Request("parentg")
        If parentg = "genw_fieldg" Then
            script = "<script language='javascript'>" & vbNewLine
            script &= "parent.frames.leftw.document.location.href=" _
                & "'genw_fieldg.aspx?pid=" & pid.iValue & "&pgid=" & pgid.iValue & "';" & vbNewLine
            script &= "</script>" & vbNewLine
            Page.ClientScript.RegisterStartupScript(GetType(String), "reloadrole", script)
        ElseIf parentg = "genw_modelg1" _
            OrElse parentg = "genw_modelg1g" _
            OrElse parentg = "genw_gen01g" Then
        End If

    End Sub
    ''' <summary>
    ''' A new pid rebinds pgid, and parentpage is then rebuilt from whichever pgid is selected after
    ''' that binding.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        Dim sql As String = "pid='" & FilterValue(pid.iValue) & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", sql, "porder asc"), True)

        sql = "pgid='" & FilterValue(pgid.iValue) & "' and gid<>'" & FilterValue(gid.iValue) & "'"
        Try
            parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", sql, "gid asc"), True)
        Catch ex As Exception
        End Try
    End Sub
    Private Function FilterValue(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function
    ''' <summary>
    ''' fid2 lists the fields already stored in apfield for this gid, and fid1 lists the remaining
    ''' allfields entries; for example, allfields "a, b,c" with b stored leaves a and c in fid1.
    ''' </summary>
    Private Sub BindDropDownField()
        Try
            Dim dv As DataView = iXmlProvider.GetDataView("apfield", "gid='" & FilterValue(gid.iValue) & "'", "porder asc")
            If dv Is Nothing Then
                fid2.Items.Clear()
            Else
                fid2.DataSource = dv
                fid2.DataBind()
                fid2.SelectedIndex = -1

                For Each li As System.Web.UI.WebControls.ListItem In fid2.Items
                    ' Text "Name" with value n1 becomes "Name(n1)"; FindByValue below matches
                    ' values, so the suffix does not affect the split.
                    li.Text = li.Text & "(" & li.Value & ")"
                Next

            End If
            fid1.Items.Clear()
            For Each s As String In Split(allfields.iValue, ",")
                s = Trim(s)
                If s <> "" Then
                    If fid2.Items.FindByValue(s) Is Nothing Then
                        fid1.Items.Add(New System.Web.UI.WebControls.ListItem(s, s))
                    End If
                End If
            Next
        Catch ex As Exception
            btn.MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the comma-separated ids in DeletedID1, then adds the ids in selectedValue1 in one
    ''' batch call.
    ''' </summary>
    Private Sub apfieldSave()
        Dim msg As String = ""
        Dim ok As Boolean = True

        If DeletedID1.Value.Trim <> "" Then
            ' Each key is (field id, gid); k(0) is reused as the loop variable.
            Dim k(1) As Object
            For Each k(0) In Split(DeletedID1.Value, ",")
                k(1) = gid.iValue
                iXmlProvider.DeleteRecord("apfield", k)
            Next
        End If

        If selectedValue1.Value.Trim <> "" Then
            Dim fieldShowname As String()
            Dim dic As New Collections.Specialized.NameValueCollection
            Dim i As Integer = 0
            ' Entries are paired by position, so the i-th allfields name maps to the i-th
            ' allfieldstype entry; fewer type entries than names throws IndexOutOfRangeException,
            ' and unlike BindDropDownField these names are not trimmed.
            fieldShowname = allfieldstype.iValue.Split(",")
            For Each s As String In allfields.iValue.Split(",")
                dic.Add(s, fieldShowname(i))
                i = i + 1
            Next
            msg = Business.AddApmodeg.apfieldBatch(pid.iValue, pgid.iValue, gid.iValue, selectedValue1.Value.Split(","), dic)
            ' A non-empty result is shown as an alert, with JavaScriptStringEncode escaping quotes
            ' in the message.
            If msg <> "" Then Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "errscript", "alert(""" & System.Web.HttpUtility.JavaScriptStringEncode(msg) & """)", True)
        End If
    End Sub
    ''' <summary>
    ''' Only parentpage depends on pgid, so pid and the field lists are left as they are.
    ''' </summary>
    Private Sub pgid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pgid.SelectedIndexChanged
        Dim sql As String = "pgid='" & FilterValue(pgid.iValue) & "' and gid<>'" & FilterValue(gid.iValue) & "'"
        Try
            parentpage.DataBind(iXmlProvider.GetDataView("apmodelg", sql, "gid asc"), True)
        Catch ex As Exception
        End Try
    End Sub
    Protected Sub setAllFields_Click(ByVal sender As Object, ByVal e As EventArgs) Handles setAllFields.Click
        setAllFieldsFields()
    End Sub
    ''' <summary>
    ''' Repeats the fid1 half of BindDropDownField against the current fid2 items.
    ''' </summary>
    Private Sub setAllFieldsFields()
        fid1.Items.Clear()
        Dim li As System.Web.UI.WebControls.ListItem
        For Each s As String In Split(allfields.iValue, ",")
            s = Trim(s)
            If s <> "" Then
                If fid2.Items.FindByValue(s) Is Nothing Then
                    li = New System.Web.UI.WebControls.ListItem
                    li.Text = s
                    li.Value = s
                    fid1.Items.Add(li)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' On a failed insert or update, Exit Select skips the field save and rebind, but the frame
    ''' script and reloadg below still run for every button.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        ' Only an insert refreshes the session keys; an edit keeps the ones set at
                        ' load time.
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                        Exit Select
                    End Try
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                        Exit Select
                    End Try
                End If
                ' Field changes are saved only after the main record was saved, then both lists
                ' are rebuilt from storage.
                apfieldSave()
                BindDropDownField()
            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    ' The transfer with npg=newload makes Page_Load restore pid and pgid from the
                    ' session.
                    Server.Transfer("gen08modelg.aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
        End Select
        Dim script As String
        script = "<script language='javascript'>" & vbNewLine
        ' If any sibling frame is named right, the left frame is pointed at the apfield grid.
        script &= "for(var i=0;i<parent.frames.length;i++){if(parent.frames(i).name=='right')"
        script &= "{parent.frames.left.document.location.href='gen01Grid.aspx?npg=apfield';}}" & vbNewLine
        script &= "</script>" & vbNewLine
        Page.ClientScript.RegisterStartupScript(GetType(String), "closed", script)
        reloadg()
    End Sub

End Class
