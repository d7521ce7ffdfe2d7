' Runs a login form: on postback it asks the rights store from GetRightDB to check the typed user
' id and password, then either queues a client-side login() call or shows an error in Label1.
Imports System.Web.UI
Public Class _default
    Inherits System.Web.UI.Page
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动Init事件中的代码

        InitializeComponent()

    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing the label on every load stops an earlier error message from lingering after a
        ' later, successful attempt.
        Me.Label1.Text = ""
        Dim b As Boolean
        Dim rightdb As Belneren.Web.Right.BelnerenRight
        If Me.IsPostBack Then
            rightdb = Belneren.Web.Right.BelnerenRightDBSeletor.GetRightDB()
            b = rightdb.LogInUser(Me.userid.Text, Me.userpwd.Text)

            If b Then
                ' The key check keeps the login() script from being registered twice in one
                ' request.
                If Not Page.IsStartupScriptRegistered("login") Then
                    Page.RegisterStartupScript("login", "<script language＝'javascript'>login()</script>")

                End If
            Else
                Me.Label1.Text = "用户名或者密码错误！"

            End If
        End If
    End Sub

End Class
