''' <summary>
''' Page class with no logic of its own: Page_Init only calls the empty InitializeComponent and
''' Page_Load does nothing, so the page shows just its markup.
''' </summary>
Public Class genw_modelg1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要修改此函数中的代码。请始终将您的用户代码放在 InitializeComponent 调用后面。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
    End Sub

End Class
