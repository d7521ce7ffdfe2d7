' Chooses the address for a frame from the DataSchema query value. It looks up the page id for
' that schema and the page type for that id. For type "05" it points srcf at UDReport.aspx, and
' otherwise srcf stays empty.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess.QueryView
Imports System.Web.UI.HtmlControls

Partial Public Class UDHandler
    Inherits System.Web.UI.Page
    Public srcf As String = "" 'iFrom中的src传参 跳转链接
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Dim DataSchema As String = Request.QueryString("DataSchema")
        Dim pgid As String = Belneren.Web.DataAccess.ModularService.GetPgid(DataSchema)
        Dim pagetype As String = Belneren.Web.DataAccess.ModularService.GetPageType(pgid)
        Select Case pagetype
            Case "05"
                ' The schema is URL-encoded so that characters such as "&" in it cannot split the
                ' query string.
                srcf = "../gen/UDReport.aspx?DataSchema=" & Server.UrlEncode(DataSchema)
        End Select
    End Sub

End Class
