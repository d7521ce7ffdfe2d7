' Shows the product's activation state and lets the user activate or cancel it. BindData reads the
' customer ID and product numbers from a license reader, fills the fields, and locks them when the
' reader reports the product as activated. The activate button checks that all three fields are
' filled and calls the activation object with the host's MAC address. On success it fills the
' product record and redirects. The cancel button clears the same record fields and marks the
' record unactivated.
Imports vb = Microsoft.VisualBasic

Public Class Activate
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此加入您的頁面程式碼以初始化頁面
        If Not IsPostBack Then
            ' Runs only on first load. After that, the action handlers call BindData themselves
            ' once they change the record.
            BindData()
        End If
    End Sub

    Private Sub BindData()
        Dim o As New BelnerenLicense.iLicenseReader

        custid.iValue = o.CustID
        ProductNo.Text = o.ProductNo
        ProductNoRuntime.Text = o.ProductNoRuntime
        ProductVersion.iValue = o.ProductVersion
        ' When the product is activated, the inputs and the activate button are disabled. The
        ' cancel button is not touched here, so it stays usable either way.
        If o.isActivate Then
            custid.Enabled = False
            ProductNo.Enabled = False
            ProductNoRuntime.Enabled = False
            ActivateBtn.Enabled = False
        Else
            custid.Enabled = True
            ProductNo.Enabled = True
            ProductNoRuntime.Enabled = True
            ActivateBtn.Enabled = True
        End If
    End Sub

    Protected Sub ActivateBtn_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateBtn.Click
        ' Each empty field ends the click with its own message, checked in this order: customer
        ' ID, product number, runtime number.
        If custid.iValue = "" Then
            msgErr.iValue = "授權編號不能為空！"
            Exit Sub
        End If
        If Me.ProductNo.iValue = "" Then
            msgErr.iValue = "註冊碼不能為空！"
            Exit Sub
        End If
        If Me.ProductNoRuntime.iValue = "" Then
            msgErr.iValue = "啓用碼不能為空！"
            Exit Sub
        End If
        ' The approduct table only has to be readable here. If it returns Nothing, activation is
        ' refused with a contact-the-provider message.
        Dim dt As DataTable = DataAccess.iXmlProvider.GetDataTable("approduct")
        If Not dt Is Nothing Then
            Dim o As New ActivateX.ActivateModular
            msgErr.iValue = ""
            Dim mac As String
            Dim prodCode As String = ProductCode.iValue
            mac = GetMACAddress()
            Dim softname As String = "adv"
            Dim license As ActivateX.ModularLicense
            ' Equal product and runtime numbers choose plain activation, and different ones choose
            ' runtime activation, which also gets the runtime number. For example, A1 with A1
            ' calls Activate and A1 with B2 calls ActivateRuntime. The comparison uses the
            ' untrimmed text, while the calls receive trimmed values.
            If Me.ProductNo.Text = Me.ProductNoRuntime.Text Then
                license = o.Activate(prodCode, Me.ProductNo.Text.Trim, mac, custid.iValue)
            Else
                license = o.ActivateRuntime(prodCode, Me.ProductNo.Text.Trim, mac, custid.iValue, Me.ProductNoRuntime.Text.Trim)
            End If
            ' The product record keyed by the product code receives the license data, both
            ' numbers, the customer ID and the activated status text.
            If license.IsLicensed Then
                Dim dr As DataRow = DataAccess.iXmlProvider.SelectSingleRecord("approduct", prodCode)
                dr("LicenseData") = license.LicenseData
                dr("productno") = Me.ProductNo.Text
                dr("ProductNoRuntime") = Me.ProductNoRuntime.Text
                dr("islicensed") = "已激活"
                dr("Custid") = custid.iValue
                ' This swaps one wording in the license message for the page's own term. The
                ' redirect with True ends the response, so on success this message and the later
                ' BindData are never shown.
                msgErr.iValue = vb.Replace(license.Message, "激活", "啓用") & vbCrLf
                ' Removes the case-sensitive text gen/Activate.aspx from the current URL, which
                ' sends the browser to the level above this page.
                Response.Redirect(Request.Url.AbsoluteUri.Replace("gen/Activate.aspx", ""), True)
            Else
                msgErr.iValue = "授權編號或啓用碼錯誤!"
            End If
            BindData()
        Else
            msgErr.iValue = "啓用失敗,請聯係提供商!"
        End If
    End Sub

    Private Function GetMACAddress() As String
        Return Utility.SystemSettings.GetMACAddress()
    End Function
    Protected Sub NoActivateBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoActivateBtn.Click
        ' Cancellation needs the product code, both numbers and the customer ID to be non-empty.
        ' Otherwise the click does nothing and shows no message. And evaluates every operand.
        If Trim(ProductCode.iValue) <> "" And ProductNo.iValue <> "" And ProductNoRuntime.iValue <> "" And custid.iValue <> "" Then
            Dim myActivate As New ActivateX.ActivateModular
            Dim macaddress As String = Utility.SystemSettings.GetMACAddress
            Dim prodNo As String = ProductNo.iValue
            Dim ProdNoRuntime As String = ProductNoRuntime.Text
            Dim myLicense As ActivateX.ModularLicense
            ' The code treats a returned license with IsLicensed true as a successful
            ' cancellation. The customer ID is taken from Text here, whereas activation uses
            ' iValue.
            myLicense = myActivate.ActivateCancel(Me.ProductCode.iValue, prodNo, macaddress, Me.custid.Text, ProdNoRuntime)

            If myLicense.IsLicensed Then
                ' Clears each field set by activation, marks the record unactivated, then BindData
                ' reloads the inputs from the license reader.
                Dim dr As DataRow = DataAccess.iXmlProvider.SelectSingleRecord("approduct", Me.ProductCode.iValue)
                dr("LicenseData") = ""
                dr("productno") = ""
                dr("ProductNoRuntime") = ""
                dr("islicensed") = "未激活"
                dr("Custid") = ""
                msgErr.iValue = "停用成功"
                BindData()
            Else
                msgErr.iValue = "停用失敗，請聯係提供商"
            End If
            myActivate.Dispose()
        End If

    End Sub
End Class
