Imports System.Web.UI.Page
Partial Public Class gen01Handle
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' URL of the page to show, chosen from the mode query value.
    ''' </summary>
    Public srcf As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request.QueryString("mode") = "table" Then
            ' Only tbid is passed on, escaped. The other branches forward the whole query string,
            ' and any other mode falls back to the field-selection page.
            srcf = "SpecTablef.aspx" & "?" & "mode=" & Request.QueryString("mode") & "&tbid=" & Uri.EscapeDataString(If(Request.QueryString("tbid"), ""))
            Me.Title = "Table"
        ElseIf Request.QueryString("mode") = "gen02detail" Then
            srcf = "gen02detail.aspx?" & Request.QueryString.ToString
            Me.Title = "Step"
        Else
            srcf = "gen01SelectFields.aspx?" & Request.QueryString.ToString
            Me.Title = "Fields"
        End If
    End Sub

End Class
