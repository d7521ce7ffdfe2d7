''' <summary>
''' A web page whose Load handler does nothing on any request.
''' </summary>
Public Class SetExpression
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
