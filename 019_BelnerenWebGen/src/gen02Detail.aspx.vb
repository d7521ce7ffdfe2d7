' Adds or edits one link entry under a parent group, stored through the GEN01modelg definition on
' IPanel1. A query string without gid means add mode, using its pgid and pid; otherwise the
' existing row is loaded. The mode is kept in ViewState so the save handler knows whether to
' insert or update. The target is either a program chosen through pid2 and then ghid, or a link
' typed into updid.
Imports System.Data
Imports System.Data.SqlClient
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.DataAccess.SQLAdapter

Partial Public Class gen02Detail
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            targetchild.Items(0).Text = iMessage.GetString("gen010104_pgid")
            targetchild.Items(1).Text = iMessage.GetString("step_custom")

            btnSave.Text = iMessage.GetString("btn_Save")
            pid2.DataBind(iXmlProvider.GetDataView("approcess", "", "porder asc"), True)
            
            ' An absent gid also counts as empty, because VB compares Nothing equal to "".
            If Request.QueryString("gid") = "" Then
                pgid.iValue = Request.QueryString("pgid")
                pid.iValue = Request.QueryString("pid")
                ViewState("pgmode") = "add"
                ishow.Enabled = False


            Else
                '查詢來源序號
                '查詢來源序號的控制編號
                ishow.Enabled = True
                ViewState("pgmode") = "edit"
                Dim rowdata As DataRow = iXmlProcess.db_Query(IPanel1, "GEN01modelg", Request.QueryString)
                If Not rowdata Is Nothing Then
                    Try
                        Dim model_gid As String = rowdata("ghid")
                        ' The row holds only the program id, so its parent pid is looked up first;
                        ' ghid is then bound to that parent's programs so the stored value is
                        ' among its items.
                        pid2.iValue = ModularService.GetPid(model_gid)
                        ghid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & Replace(pid2.iValue, "'", "''") & "'", "porder asc"), True)
                        ghid.iValue = model_gid
                    Catch ex As Exception

                    End Try
                End If
            End If


        End If
    End Sub
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If ghid.iValue = "" And targetchild.iValue = "1" Then
                iMessage.MsgBox(Me, "沒有選定程式")
                Exit Sub
            End If
            If updid.iValue = "" And targetchild.iValue = "2" Then
                iMessage.MsgBox(Me, "沒有輸入鏈接地址")
                Exit Sub
            End If
            ' Only the chosen target's field is kept: choice 1 clears the link, and any other
            ' choice clears the program.
            If targetchild.iValue = "1" Then updid.iValue = "" Else ghid.iValue = ""
            If ViewState("pgmode") = "add" Then


                ' The new gid is pgid plus one more than the largest numeric suffix after the last
                ' underscore among siblings, so P1_3 and P1_7 give P1_8, and no siblings give
                ' P1_1. A non-numeric suffix makes CInt throw, and the Catch shows that error as a
                ' message.
                Dim max As Integer = 0
                For Each row As DataRow In iXmlProvider.SelectRecords("apmodelg", "pgid='" & Replace(pgid.iValue, "'", "''") & "'")
                    Dim id As String = row("gid").ToString
                    Dim value As String = id.Substring(id.LastIndexOf("_") + 1)
                    If CInt(value) > max Then
                        max = CInt(value)
                    End If
                Next

                gid.iValue = pgid.iValue & "_" & (max + 1).ToString

                iXmlProcess.db_Insert(IPanel1, "GEN01modelg")

                ' The script closes the modal dialog with an empty return value.
                iMessage.MsgBox(Me, iMessage.GetString("Add_Success"), "var imd=new iModalDialog();imd.setArgument('returnValue','');imd.close();")
            Else
                iXmlProcess.db_Update(IPanel1, "GEN01modelg")

                iMessage.MsgBox(Me, iMessage.GetString("Save_Success"), "var imd=new iModalDialog();imd.setArgument('returnValue','');imd.close();")
            End If


        Catch ex As Exception
            iMessage.MsgBox(Me, ex.Message)
        End Try

    End Sub

    Protected Sub pid2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid2.SelectedIndexChanged
        ' Refills ghid with the selected parent's programs, doubling quotes for the filter.
        ghid.DataBind(iXmlProvider.GetDataView("apmodel", "pid='" & Replace(pid2.iValue, "'", "''") & "'", "porder asc"), True)
    End Sub


End Class
