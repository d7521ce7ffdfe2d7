Public Class setAllHandle
    Inherits System.Web.UI.Page
    Public srcf As String = ""

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Request.QueryString("pt") = "lan" Or Request.QueryString("pt") = "lan1" Or Request.QueryString("pt") = "lan2" Or Request.QueryString("pt") = "lan3" Or Request.QueryString("pt") = "lan4" Or Request.QueryString("pt") = "lan5" Or Request.QueryString("pt") = "help" Or Request.QueryString("pt") = "st" Then
            srcf = "../gen/setLanguage.aspx?" & Request.QueryString.ToString
            Me.Title = "Language"
        Else
            srcf = "../gen/setJavaScript.aspx?" & Request.QueryString.ToString
            Me.Title = "JavaScript-" & Request("fid")
        End If
    End Sub

End Class
