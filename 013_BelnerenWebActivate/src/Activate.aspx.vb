Imports System.Management
Imports Belneren.Web.Activate.ActivateService
Imports Belneren.Web.Data

Public Class Activate
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Button whose click runs btnActviate_Click; WithEvents together with the Handles clause on
    ''' that method wires the event, so renaming either side breaks the link.
    ''' </summary>
    Protected WithEvents btnActviate As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Message label shared by every path on this page: Page_Load clears it, and each outcome of
    ''' the activation click writes its text here.
    ''' </summary>
    Protected WithEvents msgErr As Belneren.Web.UI.WebControls.iLabel


    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '如果不需要人工合成的 Web 控件，可将其删除。

        '不要删除或移动该行代码。
        InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        Me.msgErr.iValue = ""
        ' The grid is filled only on the first request; on postbacks it is left unbound, so the
        ' rows shown then are not fetched again from the table.
        If Not (Me.IsPostBack) Then
            Me.ProductGrid.DataSource = iXdb.GetDataTable("approduct")
            Me.ProductGrid.DataBind()
        End If
    End Sub
    Protected WithEvents ProductGrid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents productcode As Belneren.Web.UI.WebControls.iTextBox
    Protected WithEvents productno As Belneren.Web.UI.WebControls.iTextBox
    Private Sub btnActviate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActviate.Click
        ' Only a fully empty serial stops here; whitespace passes on to the service, and the
        ' product code is not checked at this point.
        If CType(Me.productno, System.Web.UI.WebControls.TextBox).Text = "" Then
            Me.msgErr.iValue = "请输入产品序列号！"
            Exit Sub
        End If
        Dim thisrow As DataRow = iXdb.SelectSingleRecord("approduct", productcode.iValue)
        If Not (thisrow Is Nothing) Then
            Dim modularservice As New ActivateService.ActivateModular
            ' Synchronous SOAP call that blocks the request until the service replies; a network
            ' or SOAP fault is not caught here and escapes the handler.
            Dim licenseData As ModularLicense = modularservice.Activate(productcode.iValue, productno.iValue, GetMACAddress)
            If licenseData.IsLicensed Then
                ' The service's license blob, the serial and a text status go into the in-memory
                ' row; nothing in this method writes the row back to the table.
                thisrow("LicenseData") = licenseData.LicenseData
                thisrow("productno") = productno.iValue
                thisrow("islicensed") = "已激活"
                Me.msgErr.iValue = licenseData.Message
            Else
                Me.msgErr.iValue = licenseData.Message
            End If
        Else
            Me.msgErr.iValue = "产品号：" & Me.productcode.iValue & "还未安装！请先安装该产品后再激活。"
        End If

    End Sub


    Private Function GetMACAddress() As String
        ' The machine id the licence check compares (017 SystemSettings.GetMACAddress).
        Return Utility.SystemSettings.GetMACAddress()
    End Function
End Class
