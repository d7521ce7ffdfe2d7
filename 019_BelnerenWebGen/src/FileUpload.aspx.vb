Imports System.Web
Imports System.Collections

Partial Class FileUpload
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' On postback, saves every posted file into the "dir" directory once that directory is
    ''' confirmed to be inside the site.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack = True Then
            Dim filecount As Long = Request.Files.Count
            Dim filename As String
            Dim filelist As New ArrayList
            '得到文件数目 
            If filecount <> 0 Then
                '得到目标路径的地址
                Dim targetUrl As String
                Dim targetfile As HttpPostedFile
                targetUrl = Request("dir").ToString
                ' Doubled backslashes are collapsed and a trailing one ensured before the path is
                ' made absolute.
                targetUrl = Replace(targetUrl, "\\", "\")
                If Not targetUrl.EndsWith("\") Then targetUrl = targetUrl & "\"
                targetUrl = System.IO.Path.GetFullPath(targetUrl)
                Dim appRoot As String = System.IO.Path.GetFullPath(Request.PhysicalApplicationPath)
                If Not appRoot.EndsWith(System.IO.Path.DirectorySeparatorChar) Then appRoot = appRoot & System.IO.Path.DirectorySeparatorChar
                ' The comparison ignores case and needs the root's trailing separator, so only
                ' paths under the site pass.
                If Not targetUrl.StartsWith(appRoot, StringComparison.OrdinalIgnoreCase) Then
                    Throw New HttpException(403, "Forbidden")
                End If
                '遍例上传文件的所有文件
                For index As Short = 0 To filecount - 1
                    targetfile = Request.Files(index)
                    If targetfile.FileName.Trim <> "" Then
                        ' Keeps what follows the last backslash, for clients that send a full
                        ' local path, then GetFileName strips anything left.
                        filename = targetfile.FileName.Substring(targetfile.FileName.LastIndexOf("\") + 1)
                        filename = System.IO.Path.GetFileName(filename)
                        ' A name repeated within one request is saved only the first time.
                        If filelist.Contains(filename) = False Then
                            filelist.Add(filename)
                            targetfile.SaveAs(targetUrl & filename)
                        End If
                    End If
                Next
            End If
            ' The success script is written after every postback, even when no file was sent.
            Response.Write("<script language='javascript'>alert('上传成功');window.opener=null;window.returnValue='OK';window.close();</script>")
        End If
    End Sub
End Class
