' Follows the same choose-or-create flow as genw01 and genw02, redirecting to genw_model3.aspx,
' but gated by a license check. The check runs during Init through InitializeComponent and is
' stored in _licensed. page_Load reads that flag on the first request and, if it is false,
' disables btnsave and shows an activation notice. Otherwise, btnsave either redirects for a
' picked opid entry or inserts panel1 into gen01process and then redirects. The selection handler
' toggles the new-entry inputs.
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Belneren.Web.UI.WebControls

<LicenseProvider(GetType(BelnerenGenLicenseProvider))> _
Public Class genw03
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Filled in Init, which runs before page_Load reads it, so the order of these events matters.
    ''' </summary>
    Dim _licensed As Boolean

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        _licensed = LicenseManager.IsValid(GetType(genw03))
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    Protected Sub page_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            Dim wh As String = "pid<>'GEN'"
            opid.DataBind(iXmlProvider.GetDataView("approcess", wh, "porder asc"), True, iItemType.ItemIsString, "")

            ' Without a valid license, saving is turned off on the first load and the label
            ' explains that activation is required.
            If Not _licensed Then
                btnsave.Enabled = False
                Label1.Text = "系统还未激活，无法使用程序产生！<br>请查看安装文件或浏览官方网站（www.product.example）了解如何激活系统。"
            End If
        End If
    End Sub


    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        If opid.iValue <> "" Then
            Response.Redirect("genw_model3.aspx?pid=" + opid.iValue)
        ElseIf pid.iValue <> "" Then
            If name.iValue <> "" Then
                Try
                    ' Any failure of this insert goes to the Catch, which reports the error that
                    ' occurred.
                    iXmlProcess.db_Insert(panel1, "gen01process")
                    Label1.Text = "存档成功！"
                    ' Reloads without the GEN filter so that the newly saved pid can be selected.
                    opid.DataBind(iXmlProvider.GetDataView("approcess", "", "porder asc"), True, iItemType.ItemIsString, "")
                    opid.iValue = pid.iValue
                    Response.Redirect("genw_model3.aspx?pid=" + opid.iValue)
                Catch oEx As Exception
                    Label1.Text = "存档失败！系统代号 :" + System.Web.HttpUtility.HtmlEncode(pid.iValue) + " " + System.Web.HttpUtility.HtmlEncode(oEx.Message)
                End Try
            Else
                Label1.Text = "请输入系统名称!"
            End If

        Else
            Label1.Text = "请选择或输入系统代号!"
        End If
    End Sub

    Private Sub opid_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opid.SelectedIndexChanged
        If opid.iValue <> "" Then
            ' Locks the inputs while an entry is picked, because btnsave would then ignore them.
            pid.Enabled = False : name.Enabled = False : porder.Enabled = False
        Else
            pid.Enabled = True : name.Enabled = True : porder.Enabled = True
        End If
    End Sub
End Class
