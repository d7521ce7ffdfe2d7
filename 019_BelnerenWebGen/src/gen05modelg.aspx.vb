' Works as an edit form for one "gen01modelg" record whose fields, including formtype, numonpage,
' qryfilter and the isquery, isrpt and isexcel check boxes, sit in Panel1 and are read or written
' by the toolbar's db_ calls. The first request binds pid from "approcess". It then loads the
' record given by the query string and locks pid and pgid, or, for npg=newload, restores pid and
' pgid saved in session. Session keys gen01_pid, gen01_pgid and gen01_gid carry those values from
' a loaded or inserted record to the next newload. Each toolbar click ends by registering scripts
' that reload frames of the parent page.
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility

Public Class gen05modelg
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar
    Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList
    Protected WithEvents formtype As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iDropDownList
    Protected WithEvents numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric
    Protected WithEvents qryfilter As Global.Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents ILiteral6 As Global.Belneren.Web.UI.WebControls.iLiteral
    Protected WithEvents isquery As Global.Belneren.Web.UI.WebControls.iCheckBox
    Protected WithEvents isrpt As Global.Belneren.Web.UI.WebControls.iCheckBox
    Protected WithEvents isexcel As Global.Belneren.Web.UI.WebControls.iCheckBox

    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            ' Set before SetUserRight and the db_ calls, which all take the schema from btn.
            btn.DataSchema = "gen01modelg"
            Belneren.Web.Business.AccessRight.SetUserRight(btn)
            Dim sFilter As String = ""
            ' The empty filter binds all "approcess" rows in porder order.
            pid.DataBind(DataAccess.iXmlProvider.GetDataView("approcess", sFilter, "porder asc"), True)
            If Request.QueryString("npg") <> "newload" Then
                Dim drw As DataRow
                Try
                    ' Fills Panel1 from the record matching the query string, which also sets pid
                    ' for the pgid filter. On an exception drw stays Nothing and the message is
                    ' shown in Edit mode.
                    drw = DataAccess.iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try

                sFilter = "pid='" & pid.iValue & "'"
                ' When no record was read, an empty string is passed instead of reading drw, so a
                ' failed query does not touch a null row. For example, pid P2 gives the filter
                ' pid='P2'.
                pgid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodel", sFilter, "porder asc"), True, iItemType.ItemIsString, If(drw Is Nothing, "", CStr(drw("pgid"))))
                ' Once a record is loaded, pid and pgid stay as read.
                pid.ReadOnly = True
                pgid.ReadOnly = True
                ' Saved so that a following newload request starts from the same pid and pgid.
                Session("gen01_pid") = pid.iValue
                Session("gen01_pgid") = pgid.iValue
                Session("gen01_gid") = gid.iValue

            Else
                ' An empty session yields "" through CStr(Nothing), giving the filter pid=''.
                pid.iValue = CStr(Session("gen01_pid"))
                sFilter = "pid='" & pid.iValue & "'"
                pgid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodel", sFilter, "porder asc"), True, iItemType.ItemIsString, CStr(Session("gen01_pgid")))
            End If
        End If
        If btn.PgMode <> PageMode.Edit Then
        End If
    End Sub
    ''' <summary>
    ''' Registers a script only when parentg is "genw_fieldg"; it points the parent's leftw frame at
    ''' genw_fieldg.aspx with the encoded pid and pgid. Any other value adds no script.
    ''' </summary>
    Private Sub reloadg()
        Dim reloadpg As String = "", sparentg As String
        sparentg = Request.Item("parentg")
        Select Case sparentg
            Case "genw_fieldg"
                reloadpg = "<script language='javascript'>" & vbCrLf
                reloadpg += "parent.frames.leftw.document.location.href='genw_fieldg.aspx?pid=" & UrlParam(pid.iValue) & "&pgid=" & UrlParam(pgid.iValue) & "';" & vbCrLf
                reloadpg += "</script>" & vbCrLf
                Page.ClientScript.RegisterStartupScript(GetType(String), "reloadrole", reloadpg)
            Case "genw_modelg1"
            Case "genw_modelg1g"
            Case "genw_gen01g"
        End Select
    End Sub
    ''' <summary>
    ''' Returns "" for Nothing. Quotes that UrlEncode keeps are turned into %27 so the value cannot
    ''' end the single-quoted JavaScript string; for example, "x'y" becomes "x%27y".
    ''' </summary>
    Private Function UrlParam(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return Server.UrlEncode(value).Replace("'", "%27")
    End Function
    Private Sub pid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' Here the new pid alone filters the pgid list, and no value is preselected.
        Dim sFilter As String = "pid='" & pid.iValue & "'"
        pgid.DataBind(DataAccess.iXmlProvider.GetDataView("apmodel", sFilter, "porder asc"), True, iItemType.ItemIsString)
    End Sub

    Private Sub Btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Redirect stops the rest of the request from running.
        Dim cPageCall As String = "gen02field.aspx?npg=newload"
        Response.Redirect(cPageCall)
    End Sub
    ''' <summary>
    ''' Save inserts in Add mode and updates in Edit mode. After an insert the page changes to Edit
    ''' and the session values are updated, and a failed insert keeps Add mode. ConfirmDel deletes
    ''' and transfers. The frame scripts are registered after any button.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn.ToolBarClick
        Select Case btn.ButtonID
            Case iButtonID.Save
                If btn.PgMode = PageMode.Add Then
                    Try
                        DataAccess.iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                        Session("gen01_pid") = pid.iValue
                        Session("gen01_pgid") = pgid.iValue
                        Session("gen01_gid") = gid.iValue
                    Catch ex As Exception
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
                    ' With schema "gen01modelg", the target is gen01modelg.aspx?npg=newload.
                    Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                End Try
            Case Else
        End Select
        Dim sRelpg As String
        sRelpg = "<script language='javascript'>" & vbCrLf
        ' Reloads the parent's left frame with gen01g.aspx?npg=apfield once a frame named "right"
        ' is found.
        sRelpg += "for(var i=0;i<parent.frames.length;i++){if(parent.frames(i).name=='right')"
        sRelpg += "{parent.frames.left.document.location.href='gen01g.aspx?npg=apfield';}}" & vbCrLf
        sRelpg += "</script>" & vbCrLf
        Page.ClientScript.RegisterStartupScript(GetType(String), "closed", sRelpg)
        ' Runs after the "closed" script, under its own key, so both can appear on the page.
        reloadg()
    End Sub
End Class
