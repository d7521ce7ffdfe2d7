Imports Xunit

Namespace LIC
    ' /Activate/Activate.aspx (013, the older activation page) on the running site.
    Public Class ActivateOldPageTests

        <Fact>
        Public Sub ActivationIsRefusedWithTheServiceMessage()
            Dim page As New SitePage("/Activate/Activate.aspx")
            Dim html As String = page.PostBack("productcode", "BELNEREN.WEB", "productno", "SN-LIC-0005", "btnActviate", "激活")
            ' The answer of the activation service stand-in, shown in msgErr.
            Assert.Contains("激活被拒绝！", html)
            Assert.Contains("未激活", html)
        End Sub

        <Fact>
        Public Sub EmptySerialNumberIsAskedFor()
            Dim page As New SitePage("/Activate/Activate.aspx")
            Dim html As String = page.PostBack("productcode", "BELNEREN.WEB", "productno", "", "btnActviate", "激活")
            Assert.Contains("请输入产品序列号！", html)
        End Sub

    End Class
End Namespace
