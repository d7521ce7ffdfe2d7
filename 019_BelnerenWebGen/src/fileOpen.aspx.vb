Imports System.IO

Partial Class fileopen
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Loads the requested text file into openText line by line, ending each line with CRLF.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _path As String
        _path = Path.GetFullPath(Request("filepath"))
        ' A full path not starting with the application path, compared ignoring case, is refused
        ' with 403.
        If Not _path.StartsWith(Request.PhysicalApplicationPath, StringComparison.OrdinalIgnoreCase) Then
            Throw New System.Web.HttpException(403, "Forbidden")
        End If
        Dim _txt As New StreamReader(_path)
        Dim text As String = ""
        ' Peek returns -1 at end of stream, which ends the loop.
        Do While _txt.Peek >= 0
            text = _txt.ReadLine
            openText.Text = openText.Text & text & vbCrLf
        Loop
        _txt.Close()
        _txt.Dispose()
    End Sub

End Class
