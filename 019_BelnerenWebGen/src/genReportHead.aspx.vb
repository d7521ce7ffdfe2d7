Imports System.Collections.Specialized
Imports Belneren.Web.Gen.Business
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports System.Web.UI
Imports System.ComponentModel
Imports System.Web.UI.WebControls

<LicenseProviderAttribute(GetType(BelnerenGenLicenseProvider))> _
Partial Public Class genReportHead
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Edits one report-header record (paper size and orientation, process, model and title) and
    ''' the field rows stored for it in the apfield data. On the first request the page fills its
    ''' lists and, unless the query string has npg=newload, loads the record with db_Query. It keeps
    ''' pid, pgid and gid in Session so a later newload request can restore them. The toolbar's Save
    ''' inserts or updates the record, applies field deletions and additions through apfieldSave,
    ''' and rebinds fid2 (stored fields) and fid1 (fields from allfields not yet stored). _licensed
    ''' holds the license check result, and the first load uses it to enable or disable codeap.
    ''' </summary>
    Dim _licensed As Boolean

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        _licensed = ComponentModel.LicenseManager.IsValid(GetType(genReportHead))
    End Sub

    ''' <summary>
    ''' Runs InitializeComponent at Init so _licensed is set before Page_Load reads it.
    ''' </summary>
    Private Sub genReportHead_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            codeap.Enabled = _licensed

            ' Expects paperhv to already hold at least two items; index 0 gets the horizontal
            ' caption and index 1 the vertical one.
            paperhv.Items(0).Text = iMessage.GetString("ReportHead_paperh")
            paperhv.Items(1).Text = iMessage.GetString("ReportHead_paperv")

            btn.DataSchema = "ReportHead"
            AccessRight.SetUserRight(btn)
            Dim sFilter As String = ""
            ' An empty filter binds every approcess row, ordered by porder.
            pid.DataBind(iXmlProvider.GetDataView("approcess", sFilter, "porder asc"), True)

            ' codeap gets two fixed options, "01" and "02", even when it was just disabled for
            ' lack of a license.
            Dim li As New ListItem
            li.Text = iMessage.GetString("GEN01Model_codepa01")
            li.Value = "01"

            codeap.Items.Add(li)
            li = New ListItem
            li.Text = iMessage.GetString("GEN01Model_codepa02")
            li.Value = "02"
            codeap.Items.Add(li)

            ' Any npg value other than "newload", including none, opens an existing record from
            ' the query string; "newload" restores the last selections from Session instead.
            If Request.QueryString("npg") <> "newload" Then
                Dim row As DataRow
                Try
                    ' The returned row supplies the pgid used to preselect the model list; on
                    ' failure the message is shown and the rest of the load, including the
                    ' maintitle2 copy, is skipped.
                    row = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)

                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.NoSet)
                    Return
                End Try
                ' Filters models by the current process; FilterLiteral doubles quotes, so a value
                ' ab'c becomes pid='ab''c'.
                sFilter = "pid='" & FilterLiteral(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sFilter, "porder asc"), True, iItemType.ItemIsString, row("pgid"))
                ' Process and model are locked once an existing record is open.
                pid.ReadOnly = True
                pgid.ReadOnly = True

                ' These Session values are what the newload branch reads back.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue

                BindDropDownField()
            Else
                pid.iValue = Session("gen01_pid")
                sFilter = "pid='" & FilterLiteral(pid.iValue) & "'"
                pgid.DataBind(iXmlProvider.GetDataView("apmodel", sFilter, "porder asc"), True, iItemType.ItemIsString, Session("gen01_pgid"))
            End If
            maintitle2.iValue = maintitle.iValue
        End If
    End Sub
    ''' <summary>
    ''' Only a parentg request value of "genw_fieldg" registers a script, which sends the leftw
    ''' frame to genw_fieldg.aspx with the current pid and pgid; every other value does nothing.
    ''' </summary>
    Private Sub reloadg()
        Dim parentg As String
        Dim relodg As String = ""
        relodg = Request.Item("parentg")
        Select Case relodg
            Case "genw_fieldg"
                parentg = "<script language='javascript'>" & vbCrLf
                parentg += "parent.frames.leftw.document.location.href='genw_fieldg.aspx?pid=" + pid.iValue + "&pgid=" + pgid.iValue + "';" & vbCrLf
                parentg += "</script>" & vbCrLf
                Page.ClientScript.RegisterStartupScript(Me.GetType(), "reloadrole", parentg)
            Case "genw_modelg1", "genw_modelg1g"
            Case "genw_gen01g"
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Convert.ToString turns Nothing into an empty string, so the result can always be embedded in
    ''' a quoted filter.
    ''' </summary>
    Private Function FilterLiteral(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' A new process rebinds the model list with nothing preselected.
    ''' </summary>
    Private Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pid.SelectedIndexChanged
        Dim sFilter As String
        sFilter = "pid='" & FilterLiteral(pid.iValue) & "'"
        pgid.DataBind(iXmlProvider.GetDataView("apmodel", sFilter, "porder asc"), True, iItemType.ItemIsString)
    End Sub
    Private Sub BindDropDownField()
        Try
            Dim ls As ListItem

            Dim dv As DataView = iXmlProvider.GetDataView("apfield", "gid='" & FilterLiteral(gid.iValue) & "' ", "porder asc")
            ' Page types "19" and "05" show the fnameg column as item text; other types keep the
            ' control's existing DataTextField.
            Dim pagetype As String = ModularService.GetPageType(pgid.iValue)
            If pagetype = "19" OrElse pagetype = "05" Then
                fid2.DataTextField = "fnameg"
            End If
            If dv Is Nothing Then
                fid2.Items.Clear()
            Else
                fid2.DataSource = dv
                fid2.DataBind()
                fid2.SelectedIndex = -1


                'start codedebug webform add (fldname)
                For Each ls In fid2.Items
                    ' Appends each value to its text, so an item with text Name and value code
                    ' shows as Name(code).
                    ls.Text = ls.Text + "(" + ls.Value + ")"
                Next
                'end codedebug
            End If

            fid1.Items.Clear()
            Dim fn As String

            ' Entries are trimmed and blanks skipped; with allfields "a, b,,c" and b already in
            ' fid2, fid1 receives a and c.
            For Each fn In Split(allfields.iValue, ",")
                fn = Trim(fn)
                If fn <> "" Then
                    If fid2.Items.FindByValue(fn) Is Nothing Then
                        fid1.Items.Add(New ListItem(fn, fn))
                    End If
                End If
            Next

        Catch ex As Exception
            Dim Sql As SqlClient.SqlException = TryCast(ex.InnerException, SqlClient.SqlException)
            ' SQL Server error 208 (invalid object name) is ignored silently; any other error is
            ' shown in the current page mode.
            If Sql Is Nothing OrElse Sql.Number <> 208 Then
                btn.MsgBox(ex.Message, btn.PgMode)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Deletes each comma-separated id in DeletedID1 together with gid, then saves the selected
    ''' fields when selectedValue1 is not blank.
    ''' </summary>
    Private Sub apfieldSave()
        Dim errmsg As String
        Dim dta As Boolean = True
        If DeletedID1.Value.Trim <> "" Then
            Dim ar() As String = Split(DeletedID1.Value, ",")
            Dim args(1) As Object
            For Each s As String In ar
                args(0) = s
                args(1) = gid.iValue
                iXmlProvider.DeleteRecord("apfield", args)
            Next
        End If
        If selectedValue1.Value.Trim <> "" Then
            Dim nvc As New NameValueCollection()
            Dim i As Integer = 0
            ' Names and types are paired by position, so "a,b" with "int,varchar" maps a to int
            ' and b to varchar; allfieldstype needs at least as many entries as allfields or the
            ' indexing throws.
            Dim fieldstypes() As String = allfieldstype.iValue.Split(",")
            For Each s As String In allfields.iValue.Split(",")
                nvc.Add(s, fieldstypes(i))
                i = i + 1
            Next

            ' Cleared first, so the query-field argument is an array holding one empty string.
            QueryFields.iValue = ""
            errmsg = Business.AddApmodeg.apfieldSaveReport(pid.iValue, pgid.iValue, gid.iValue, tbname.iValue, selectedValue1.Value.Split(","), QueryFields.iValue.Split(","), nvc)
            nvc = Nothing
            If errmsg <> "" Then
                ' The message is JavaScript-encoded before it goes inside the alert literal.
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "errscript", "<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(errmsg) & "')</script>")
            End If
        End If
    End Sub

    Private Sub tbname_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbname.TextChanged
        BindDropDownField()
    End Sub

    ''' <summary>
    ''' Same fid1 rebuild as in BindDropDownField, but without reloading fid2 from the data.
    ''' </summary>
    Private Sub setAllFieldsAndQueryFields()
        fid1.Items.Clear()

        Dim fn As String
        Dim li As ListItem
        For Each fn In Split(allfields.iValue, ",")
            fn = Trim(fn)
            If fn <> "" AndAlso fid2.Items.FindByValue(fn) Is Nothing Then
                li = New ListItem()
                li.Text = fn
                li.Value = fn
                fid1.Items.Add(li)
            End If
        Next
    End Sub

    Protected Sub BtnExec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnExec.Click
        setAllFieldsAndQueryFields()

    End Sub

    ''' <summary>
    ''' Any size other than A3 falls back to A4; for A4 with "h" the height is 29.7 and the width
    ''' 21, and any other orientation swaps them.
    ''' </summary>
    Protected Sub papersize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles papersize.SelectedIndexChanged
        Dim w, h As String
        Select Case papersize.iValue
            Case "A3"
                w = "29.7" : h = "42"
            Case "A4"
                w = "21" : h = "29.7"
            Case Else
                w = "21" : h = "29.7"
        End Select
        If paperhv.iValue = "h" Then
            paperheight.iValue = h
            paperwidth.iValue = w
        Else
            paperheight.iValue = w
            paperwidth.iValue = h
        End If
    End Sub
    ''' <summary>
    ''' Same size table and swap as papersize_SelectedIndexChanged, so either control leaves the two
    ''' dimension fields consistent.
    ''' </summary>
    Protected Sub paperhv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles paperhv.SelectedIndexChanged
        Dim w, h As String
        Select Case papersize.iValue
            Case "A3"
                w = "29.7" : h = "42"
            Case "A4"
                w = "21" : h = "29.7"
            Case Else
                w = "21" : h = "29.7"
        End Select
        If paperhv.iValue = "h" Then
            paperheight.iValue = h
            paperwidth.iValue = w
        Else
            paperheight.iValue = w
            paperwidth.iValue = h
        End If
    End Sub
    ''' <summary>
    ''' A failed insert or update returns early, skipping the field save and the frame scripts
    ''' below; a successful insert switches the page to Edit mode.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Dim parentright As String
        Select Case btn.ButtonID
            Case iButtonID.Save
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                        Return
                    End Try

                    ' Session is refreshed only after an insert, since an edited record already
                    ' set these values on load.
                    Session("gen01_pid") = pid.iValue
                    Session("gen01_pgid") = pgid.iValue
                    Session("gen01_gid") = gid.iValue
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        iXmlProcess.db_Update(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                        Return

                    End Try
                End If
                ' Fields are saved after the header record, and rebinding then shows the stored
                ' fields in fid2.
                apfieldSave()
                BindDropDownField()


            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(Panel1, btn.DataSchema)
                    Server.Transfer("gen08modelg.aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try


        End Select
        ' Registered for every toolbar click that did not return early: if a frame named right
        ' exists, the left frame is sent to gen01Grid.aspx; reloadg then adds its own reload.
        parentright = "<script language='javascript'>" & vbCrLf
        parentright += "for(var i=0;i<parent.frames.length;i++){if(parent.frames(i).name=='right')"
        parentright += "{parent.frames.left.document.location.href='gen01Grid.aspx?npg=apfield';}}" & vbCrLf
        parentright += "</script>" & vbCrLf
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "closed", parentright)
        reloadg()
    End Sub
End Class
