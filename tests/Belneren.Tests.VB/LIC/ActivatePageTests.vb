Imports Xunit

Namespace LIC
    ' /gen/Activate.aspx (019 Activate) on the running site: the activation service stand-in always
    ' refuses, so every request is refused and no licence field is stored.
    Public Class ActivatePageTests

        <Fact>
        Public Sub ActivationIsRefusedAndNothingIsStored()
            Dim page As New SitePage("/gen/Activate.aspx")
            Dim html As String = page.PostBack("custid", "CUST-LIC-01", "ProductNo", "SN-LIC-0001", "ProductNoRuntime", "SN-LIC-0001", "ActivateBtn", "啓用")
            Assert.Contains("授權編號或啓用碼錯誤!", html)
            ' The page rebinds from approduct: the typed values come back empty, nothing was stored.
            Assert.DoesNotContain("CUST-LIC-01", html)
            Assert.DoesNotContain("SN-LIC-0001", html)
        End Sub

        ' A registration code that differs from the activation code goes through ActivateRuntime.
        <Fact>
        Public Sub RuntimeActivationIsRefused()
            Dim page As New SitePage("/gen/Activate.aspx")
            Dim html As String = page.PostBack("custid", "CUST-LIC-02", "ProductNo", "SN-LIC-0002", "ProductNoRuntime", "RT-LIC-0002", "ActivateBtn", "啓用")
            Assert.Contains("授權編號或啓用碼錯誤!", html)
            Assert.DoesNotContain("RT-LIC-0002", html)
        End Sub

        <Fact>
        Public Sub CancelIsRefused()
            Dim page As New SitePage("/gen/Activate.aspx")
            Dim html As String = page.PostBack("custid", "CUST-LIC-03", "ProductNo", "SN-LIC-0003", "ProductNoRuntime", "SN-LIC-0003", "NoActivateBtn", "停用")
            Assert.Contains("停用失敗，請聯係提供商", html)
        End Sub

        <Fact>
        Public Sub EmptyCustomerIdIsAskedFor()
            Dim page As New SitePage("/gen/Activate.aspx")
            Dim html As String = page.PostBack("custid", "", "ProductNo", "SN-LIC-0004", "ProductNoRuntime", "SN-LIC-0004", "ActivateBtn", "啓用")
            Assert.Contains("授權編號不能為空！", html)
        End Sub

    End Class
End Namespace
