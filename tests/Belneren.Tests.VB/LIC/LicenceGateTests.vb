Imports System.Text.RegularExpressions
Imports Belneren.Web.Utility
Imports Xunit

Namespace LIC
    Public Class LicenceGateTests

        ' Mono has no WMI: the machine id comes from the network cards, written as WMI writes a MAC.
        <Fact>
        Public Sub MachineIdIsTheMACOfANetworkCard()
            Assert.Matches("^[0-9A-F]{2}(:[0-9A-F]{2}){5}$", SystemSettings.GetMACAddress())
        End Sub

        ' genw03 is gated by BelnerenGenLicenseProvider: unlicensed, code generation is locked.
        <Fact>
        Public Sub GatedDesignerPageShowsItsUnlicensedState()
            Dim html As String = New SitePage("/gen/genw03.aspx").Html
            Assert.Contains("系统还未激活，无法使用程序产生！", html)
            Assert.Matches("<input[^>]*name=""btnsave""[^>]*disabled", html)
        End Sub

    End Class
End Namespace
