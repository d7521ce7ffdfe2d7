''' <summary>
''' Chooses the frame source srcf. With mode=table it points to SpecTablef.aspx with the encoded
''' mode and tbid; any other request passes its whole query string to SpecSelectFields.aspx, and the
''' title is set to match.
''' </summary>
Public Class SpecHandle
    Inherits System.Web.UI.Page
    Public srcf As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request.QueryString("mode") = "table" Then
            srcf = "SpecTablef.aspx?mode=" & Server.UrlEncode(Request.QueryString("mode")) & "&tbid=" & Server.UrlEncode(Request.QueryString("tbid"))
            Me.Title = "Table"
        Else
            srcf = "SpecSelectFields.aspx?" & Request.QueryString.ToString
            Me.Title = "Fields"
        End If
    End Sub

End Class
