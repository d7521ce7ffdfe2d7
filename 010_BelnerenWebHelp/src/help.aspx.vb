Imports System.Web.UI
Imports Belneren.Web.UI.WebControls
Public Class help : Inherits System.Web.UI.Page 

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
        Dim pid, pgid As String
        ' Prefixing "" turns a missing parameter (Nothing) into an empty string before
        ' lowercasing, so ?pid=ABC gives "abc" and no pid gives "".
        pid = ("" & Request.QueryString("pid")).ToLower
        pgid = ("" & Request.QueryString("pgid")).ToLower
        ' Both values reach the markup only after HTML encoding, as hidden inputs with ids pid and
        ' pgid.
        Response.Write("<input type=hidden id=pid value=""" & Server.HtmlEncode(pid) & """>" & "<input type=hidden id=pgid value=""" & Server.HtmlEncode(pgid) & """>")

        '将用户代码放入下面以初始化页
    End Sub

End Class
