' Code-behind for a page that edits one record of the "gen01Form" schema held in panel1 and lists
' the matching "apmodelg" rows in a grid. On first load it fills the pid and doc lists and takes
' pid from the query string. Unless npg is "newload", it also loads the record, fills apmenucode
' for that pid and shows the grid. The toolbar inserts, updates or deletes, then reloads the
' frames. RefreshBtn deletes one grid row and rebinds.
Imports System.Data
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Business

Partial Public Class GEN02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Style text that hides an element by default; it is cleared to "" once a record is loaded or
    ''' saved.
    ''' </summary>
    Public pgmode As String = "style='display:none'"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        IGridView1.Attributes("bordercolor") = "#666666"

        If Not IsPostBack Then
            btn.DataSchema = "gen01Form"

            AccessRight.SetUserRight(btn)

            ' One view of "approcess", sorted by porder, feeds both the pid and doc lists.
            Dim dvt As DataView = iXmlProvider.GetDataView("approcess", "", "porder asc")
            pid.DataBind(dvt, True)
            doc.DataBind(dvt, "")

            ' Any exception from setting pid is swallowed, so the page still opens without a valid
            ' pid.
            Try
                pid.iValue = Request.QueryString("pid")
            Catch ex As Exception

            End Try

            ' Delete reopens this page with npg=newload, which skips loading a record and leaves
            ' the grid hidden.
            If Request.QueryString("npg") <> "newload" Then
                Dim drt As DataRow = iXmlProcess.db_Query(panel1, btn.DataSchema, Request.QueryString)

                Try
                    ' Single quotes are doubled so pid stays inside the filter's string literal,
                    ' for example O'K becomes O''K. The list must be bound before its value is set
                    ' on the next line.
                    apmenucode.DataBind(iXmlProvider.GetDataView("apmenu", "pid='" + Replace(pid.iValue, "'", "''") + "'", "porder asc"), True, iItemType.ItemIsString)
                    apmenucode.iValue = drt("apmenucode")
                Catch ex As Exception

                End Try

                pgmode = ""
                BindGrid()
            End If
        End If

    End Sub

    Protected Sub pid_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pid.SelectedIndexChanged
        ' Changing pid rebuilds the apmenucode choices so they match the new pid.
        apmenucode.DataBind(iXmlProvider.GetDataView("apmenu", "pid='" + Replace(pid.iValue, "'", "''") + "'", "porder asc"), True, iItemType.ItemIsString)
    End Sub

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        Dim script As String
        Dim ngp As String = "apmodelg"
        script = vbCrLf
        Select Case btn.ButtonID
            Case iButtonID.Save
                ' A failed insert keeps the page in Add mode. Every other outcome passes Edit.
                If btn.PgMode = PageMode.Add Then
                    'Input 
                    Try
                        iXmlProcess.db_Insert(panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Add)
                        ' Leaving early skips the frame reload and keeps pgmode unchanged.
                        Exit Sub
                    End Try
                    script += "parent.frames['left'].document.location.href='gen01Grid.aspx?npg=" + ngp + "';" + vbCrLf
                    Page.ClientScript.RegisterStartupScript(Me.GetType, "closed", script, True)
                ElseIf btn.PgMode = PageMode.Edit Then
                    '修改
                    Try
                        iXmlProcess.db_Update(panel1, btn.DataSchema)
                        btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                    Catch ex As Exception
                        btn.MsgBox(ex.Message, PageMode.Edit)
                        Exit Sub
                    End Try
                End If
                pgmode = ""
            Case iButtonID.ConfirmDel

                Try
                    iXmlProcess.db_Delete(panel1, btn.DataSchema)
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Edit)
                    Exit Sub
                End Try

                script += "parent.frames['left'].document.location.href='gen01Grid.aspx?npg=" + ngp + "';" + vbCrLf
                ' After a delete, the left list reloads and the right frame reopens empty.
                script += "parent.frames['right'].document.location.href='gen02.aspx?npg=newload';" + vbCrLf
                Page.ClientScript.RegisterStartupScript(Me.GetType, "closed", script, True)
        End Select
    End Sub
    Protected Sub RefreshBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshBtn.Click
        ' An empty giddel only rebinds the grid. Otherwise the "apmodelg" row with that gid is
        ' deleted first.
        If Not giddel.iValue = "" Then
            iXmlProvider.DeleteRecords("apmodelg", "gid='" + Replace(giddel.iValue, "'", "''") + "'")
        End If
        BindGrid()
    End Sub

    Private Sub BindGrid()
        '绑定样页
        Dim vw As DataView = iXmlProvider.GetDataView("apmodelg", "pgid='" + Replace(pgid.iValue, "'", "''") + "'", "updtime asc")
        IGridView1.DataSource = vw
        IGridView1.DataBind()
        vw.Dispose()
    End Sub
End Class
