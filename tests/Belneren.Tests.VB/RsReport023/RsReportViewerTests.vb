Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace RsReport023
    ' The Reporting Services viewer /RsReport/ (023) on the running site: it loads the report server's
    ' address of the report ({pid}Report/{gid}, web.config RSservername) with the page's query values,
    ' except pid, gid, x, y and sel, into its frame openframe.
    Public Class RsReportViewerTests
        <Fact>
        Public Sub FrameLoadsTheReportWithTheQueryValues()
            Dim page As New SitePage("/RsReport/rsReportViewer.aspx?gid=pop0301&userid=admin&x=1&sel=2", ProgramContainerTests.LoggedIn())
            Dim m As Match = Regex.Match(page.Html, "openframe\.src='([^']*)'")
            Assert.True(m.Success, page.Html)
            Dim url As String = Regex.Unescape(m.Groups(1).Value)
            Assert.Equal(New Uri(SitePage.Site).Port, New Uri(url).Port)
            Assert.EndsWith("/POPReport/pop0301&userid=admin&rc:Toolbar=true&rc:LinkTarget=openframe&rc:Parameters=false", url)
        End Sub

        ' The criteria viewer: a value without a name in the address (&print) is passed over, and a named
        ' one still fills and locks its criterion.
        <Fact>
        Public Sub CriteriaViewerOpensWithAValueWithoutAName()
            Dim page As New SitePage("/RsReport/rsReportViewerWithCretiria.aspx?gid=SAMPLERS&code=A1&print", ProgramContainerTests.LoggedIn())
            Assert.Contains("<input type=""text"" value=""A1"" readonly=""ReadOnly"" name=""code""", page.Html)
        End Sub
    End Class
End Namespace
