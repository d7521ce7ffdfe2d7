Partial Class exportwindow
    Inherits System.Web.UI.Page

#Region " Web Form 設計工具產生的程式碼 "

    '該項呼叫為 Web Form 設計工具所need的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此crCodeBind要 InitializeComponent。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

    End Sub
End Class
