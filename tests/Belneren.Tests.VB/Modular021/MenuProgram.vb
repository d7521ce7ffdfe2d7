Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Xunit

Namespace Modular021
    ' A program of the POP menu opened as the portal opens it: the menu link (005 getMenus, loadpg) gives
    ' the container (/common/pghandle*.aspx?pgid=), whose frame holds the program's page. The report
    ' programs SAMPLECR, SAMPLERS and SAMPLESTA report on SAMPLE's table sample; Rows adds rows of a test's own
    ' there (codes of one run).
    Friend Class MenuProgram

        Friend Shared Function Open(ByVal pgid As String, ByVal cookies As CookieContainer) As SitePage
            Dim menu As String = ProgramContainerTests.Menu(cookies, "POP", "apmenu", "")
            Dim link As Match = Regex.Match(menu, "loadpg\('\.\./common/([^']*)','" & pgid & "'")
            Assert.True(link.Success, menu)
            Dim container As New SitePage("/common/" & link.Groups(1).Value & "?pgid=" & pgid, cookies)
            Dim frame As Match = Regex.Match(container.Html, "<iframe [^>]*src=""([^""]*)""")
            Assert.True(frame.Success, container.Html)
            Dim page As New Uri(New Uri(SitePage.Site & "/common/"), WebUtility.HtmlDecode(frame.Groups(1).Value))
            Return New SitePage(page.PathAndQuery, cookies)
        End Function

        ' Rows (code, name, qty) in sample whose codes start with a key of this run, which is returned.
        Friend Shared Function Rows(ByVal ParamArray values()() As String) As String
            Dim run As String = "RUN" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant()
            Dim db As Belneren.Web.DataAccess.BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
            Try
                For Each r() As String In values
                    db.ExecuteSQL("insert into sample (code, name, qty) values ('" & run & r(0) & "', '" & r(1) & "', " & r(2) & ")")
                Next
            Finally
                db.Dispose()
            End Try
            Return run
        End Function
    End Class
End Namespace
