' Lists the files in the ../common/tmp folder with their last write time and a link to a detail
' page, and deletes files the user selects. QueryAction rebuilds an in-memory table from the
' folder on every call and binds it to the grid. It is run on the first request, by the Query
' button and after each delete, so the grid always shows the folder's current contents. Deletion
' resolves each posted name against the folder and removes only paths that IsInFolder confirms
' still lie inside it.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports Belneren.Web.Business
Imports System.IO.Directory
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Configuration


Partial Class SysError
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        If Not IsPostBack Then
            Me.IDataGrid1.Attributes("bordercolor") = "#666666"
            Me.btn.DataSchema = "SysError"
            Me.btn.UserID = Belneren.Web.Business.Business.Userid

            Me.btn.IsQuery = True
            Me.btn.IsExecute = False

            QueryAction()
        End If

    End Sub

    Private Sub QueryAction()

        Dim strTable As DataTable
        Dim dr As DataRow
        Dim filename As System.IO.FileInfo
        strTable = New DataTable("tt")
        strTable.Columns.Add(New DataColumn("filename", Type.GetType("System.String")))
        strTable.Columns.Add(New DataColumn("ddate", Type.GetType("System.String")))
        strTable.Columns.Add(New DataColumn("hpstr", Type.GetType("System.String")))
        ' MapPath resolves the relative path from this page's location. The same folder is used by
        ' DelBtn_Click and by SysErrorDetail.
        Dim kk As New System.IO.DirectoryInfo(Server.MapPath("../common/tmp"))
        For Each filename In kk.GetFiles()
            dr = strTable.NewRow()
            dr("filename") = filename.Name
            ' The year-first, fixed-width format makes text order of ddate match time order.
            dr("ddate") = filename.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss")
            ' The link passes the file name as the filename query parameter. SysErrorDetail reads
            ' it as FileName, which works because ASP.NET query string keys are case-insensitive.
            dr("hpstr") = "javascript:OpenWindow('../gen/SysErrorDetail.aspx?filename=" + filename.Name + "')"
            strTable.Rows.Add(dr)
        Next
        If strTable.Rows.Count = 0 Then
            IDataGrid1.DataSource = strTable
            IDataGrid1.DataBind()
        Else
            IDataGrid1.DataSource = strTable
            IDataGrid1.DataBind()
        End If
        strTable.Dispose()

    End Sub

    Protected Sub DelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelBtn.Click
        Dim vFid, delRecord As String

        ' pgid holds the chosen file names separated by commas. Empty entries are skipped.
        delRecord = Request.Item("pgid")
        Dim tmpFolder As String = Server.MapPath("../common/tmp")
        For Each vFid In Split(delRecord, ",")
            If vFid <> "" Then
                ' GetFullPath collapses ".." segments, so "..\x.log" resolves to the parent folder
                ' and fails the check below. A rooted name makes Combine return that name
                ' unchanged, so it also ends up outside the folder.
                Dim fullPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(tmpFolder, vFid))
                If IsInFolder(tmpFolder, fullPath) Then
                    System.IO.File.Delete(fullPath)
                End If

            End If
        Next
        ' The list is rebuilt so deleted files drop out of the grid.
        QueryAction()

    End Sub

    Private Function IsInFolder(ByVal folder As String, ByVal fullPath As String) As Boolean
        ' A trailing separator is forced on the root so that a sibling folder does not pass. With
        ' root "C:\site\common\tmp\", the path "C:\site\common\tmp2\a.txt" fails the prefix test.
        ' Case is ignored in the comparison.
        Dim root As String = System.IO.Path.GetFullPath(folder).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Return fullPath.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        If Me.btn.ButtonID = iButtonID.Query Then
            QueryAction()
        End If
    End Sub

End Class
