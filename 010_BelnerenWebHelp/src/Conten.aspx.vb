Public Class Conten : Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '将用户代码放入下面以初始化页
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pid As String = Request.QueryString("pid")
        Dim pgid As String = Request.QueryString("pgid")

        If pid <> "" And pgid <> "" Then
            Response.Redirect(pid & "/" & pgid & ".htm")
        Else
            Response.Redirect("main/system.htm")
        End If

        '将用户代码放入下面以初始化页
    End Sub

End Class
