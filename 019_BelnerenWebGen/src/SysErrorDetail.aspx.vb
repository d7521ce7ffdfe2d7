' Shows the text of one file from ../common/tmp, named by the FileName query parameter. The file
' is read only when its resolved path stays inside that folder, using the same IsInFolder rule as
' SysError. Its text is HTML-encoded into Content. Any failure, including a missing parameter,
' leaves Content unset.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Configuration
Imports Belneren.Web.Utility

Partial Class SysErrorDetail
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ' A missing parameter gives Nothing. Path.Combine then throws, and the Catch below absorbs
        ' it.
        Dim filename As String = Request.QueryString("FileName")


        Try
            Dim tmpFolder As String = Server.MapPath("../common/tmp")
            Dim fullPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(tmpFolder, filename))
            If IsInFolder(tmpFolder, fullPath) Then
                ' Encoding makes the file's text display literally instead of being read as
                ' markup.
                Content.iValue = Server.HtmlEncode(System.IO.File.ReadAllText(fullPath))
            End If

        Catch myEx As Exception

        End Try

    End Sub

    Private Function IsInFolder(ByVal folder As String, ByVal fullPath As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(folder).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Return fullPath.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
