Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Business
Imports Belneren.Web.Utility


''' <summary>
''' 概述:  应用流程制定 
''' 参数: npg-next page
''' </summary>
Public Class SpecProcess
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' db_Query, db_Insert, db_Update and db_Delete all take btn.DataSchema, so it is set
            ' before any record is read or written.
            btn.DataSchema = "SpecProcess"
            AccessRight.SetUserRight(btn)
            ' Any npg value other than "newload", including none, loads the record named by the
            ' query string and opens it in Edit mode; "newload" opens a blank form in Add mode.
            If Request.QueryString("npg") <> "newload" Then
                Try
                    iXmlProcess.db_Query(panel1, btn.DataSchema, Request.QueryString) ' 数据库取数
                    ' gen01Form's new-entry branch reads gen01_pid back, so new entries start
                    ' under the product last opened here.
                    Session("gen01_pid") = pid.iValue
                    btn.PgMode = Web.PageMode.Edit
                Catch ex As Exception
                    ' On a load failure the message is shown with PageMode.NoSet, so neither Edit
                    ' nor Add mode is chosen.
                    btn.MsgBox(ex.Message, Web.PageMode.NoSet)
                End Try
            Else
                btn.PgMode = Web.PageMode.Add
            End If
        End If
    End Sub


    ''' <summary>
    ''' scp collects client script that reloads the frames after a save or delete. Other button ids
    ''' still register it, holding only a line break.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Dim scp As String = vbCrLf
        Select Case btn.ButtonID
            Case iButtonID.Save
                If btn.PgMode = PageMode.Add Then
                    Try
                        iXmlProcess.db_Insert(panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), Web.PageMode.Edit)
                        Session("gen01_pid") = pid.iValue
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, Web.PageMode.Add)
                    End Try
                    ' This reload runs even when the insert failed, and the left list opens with
                    ' npg=newload.
                    scp += "parent.frames.left.document.location.href='SpecGrid.aspx?npg=newload';" & vbCrLf
                ElseIf btn.PgMode = PageMode.Edit Then
                    Try
                        iXmlProcess.db_Update(panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), Web.PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, Web.PageMode.Edit)
                    End Try
                    scp += "parent.frames.left.document.location.href='SpecGrid.aspx';" & vbCrLf
                End If
            Case iButtonID.ConfirmDel
                Try
                    iXmlProcess.db_Delete(panel1, btn.DataSchema)
                    ' The right frame is reset to a blank entry only if the delete succeeded; the
                    ' left list reloads either way.
                    scp += "parent.frames.right.document.location.href='SpecProcess.aspx?npg=newload';" & vbCrLf
                Catch ex As Exception
                    btn.MsgBox(ex.Message, Web.PageMode.Edit)
                End Try
                scp += "parent.frames.left.document.location.href='SpecGrid.aspx';" & vbCrLf
        End Select
        Page.ClientScript.RegisterStartupScript(GetType(String), "reloadrole", scp, True)
    End Sub


End Class
