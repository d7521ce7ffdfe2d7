Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace CrReport008
    ' The Crystal Reports viewer /CrReport/ (008) on the running site, behind the login (admin): the
    ' users report pop0301 (apmodelg qryfilter with @userid#r@ / @enduserid#e@, table "users") shown
    ' by the report viewer stand-in, and its export to a file that exportwindow.aspx offers.
    Public Class CrReportViewerTests
        Private Const Report As String = "/CrReport/CrReportViewer.aspx?gid=pop0301"

        <Fact>
        Public Sub ViewerShowsTheRowsOfTheReportSqlWithItsQueryValues()
            Dim page As New SitePage(Report & "&userid=admin&enduserid=admin", ProgramContainerTests.LoggedIn())
            Assert.Contains("<h3>Users report</h3>", page.Html)
            Assert.Contains("<td>admin</td>", page.Html)
            Assert.Contains("userid: admin", page.Html)
        End Sub

        <Fact>
        Public Sub EmptyEndValueMeansNoUpperBound()
            ' @enduserid#e@ of an empty value is "zzzz…": every user from "a" on
            Dim page As New SitePage(Report & "&userid=a&enduserid=", ProgramContainerTests.LoggedIn())
            Assert.Contains("<td>admin</td>", page.Html)
            page = New SitePage(Report & "&userid=b&enduserid=", ProgramContainerTests.LoggedIn())
            Assert.DoesNotContain("<td>admin</td>", page.Html)
        End Sub

        <Fact>
        Public Sub ExportToExcelWritesTheReportFileThatTheExportWindowOffers()
            Dim page As New SitePage(Report & "&userid=admin&enduserid=admin", ProgramContainerTests.LoggedIn())
            Dim html As String = page.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Excel")
            Dim m As Match = Regex.Match(html, "exportwindow\.aspx\?name=(pop0301_\d{14}_[0-9a-f]{32}\.xls)")
            Assert.True(m.Success, html)
            Using client As New WebClient
                Dim file As String = client.DownloadString(SitePage.Site & "/CrReport/tmp/" & m.Groups(1).Value)
                Assert.Contains("<td>admin</td>", file)
            End Using
        End Sub
    End Class
End Namespace
