Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace CrReport008
    ' Reports with criteria: the criteria form is 021 Hdb's from the program's apfieldquery rows (isquery),
    ' the report is apmodelg.qryfilter with @code#r@ / @endcode#e@ filled from it. SAMPLECR opens in the
    ' Crystal Reports viewer (008, its stand-in shows the rows), SAMPLERS in the Reporting Services viewer
    ' (023), which loads the report server's address (its stand-in runs the query) into its frame.
    Public Class ReportCriteriaTests

        Private Shared Function Codes(ByVal html As String) As String
            Dim s As String = ""
            For Each m As Match In Regex.Matches(html, "<tr><td>(RUN\w+)</td>")
                s &= m.Groups(1).Value & ";"
            Next
            Return s
        End Function

        <Fact>
        Public Sub CrystalReportShowsOnlyTheRowsOfTheCriteria()
            Dim run As String = MenuProgram.Rows({"A", "north", "2"}, {"B", "north", "3"}, {"C", "south", "5"})
            Dim page As SitePage = MenuProgram.Open("SAMPLECR", ProgramContainerTests.LoggedIn())
            Assert.Matches("<input type=""text"" name=""endcode"" id=""endcode""", page.Html)
            page.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Query", "code", run & "B", "endcode", run & "C")
            Assert.Equal(run & "B;" & run & "C;", Codes(page.Html))
        End Sub

        <Fact>
        Public Sub RsReportShowsOnlyTheRowsOfTheCriteria()
            Dim run As String = MenuProgram.Rows({"A", "north", "2"}, {"B", "north", "3"}, {"C", "south", "5"})
            Dim page As SitePage = MenuProgram.Open("SAMPLERS", ProgramContainerTests.LoggedIn())
            page.PostBack("code", run & "A", "endcode", run & "B", "btnquery.x", "1", "btnquery.y", "1")
            Dim frame As Match = Regex.Match(page.Html, "openframe\.src='([^']*)'")
            Assert.True(frame.Success, page.Html)
            Dim report As New Uri(Regex.Unescape(frame.Groups(1).Value))
            Using client As New WebClient
                Assert.Equal(run & "A;" & run & "B;", Codes(client.DownloadString(SitePage.Site & report.PathAndQuery)))
            End Using
        End Sub

        ' RenderMode=EasyUI (ToolBarCR): the criteria come from the address and the report runs at once.
        <Fact>
        Public Sub CrystalReportInEasyUiModeRunsWithTheCriteriaOfTheAddress()
            Dim run As String = MenuProgram.Rows({"A", "north", "2"}, {"B", "north", "3"})
            Dim page As New SitePage("/CrReport/CrReportViewerWithCretiria.aspx?gid=SAMPLECR&RenderMode=EasyUI&code=" & run & "B&endcode=" & run & "Z", ProgramContainerTests.LoggedIn())
            Assert.Equal(run & "B;", Codes(page.Html))
            Assert.Matches("<table id=""InputTable"" style=""display:none;""", page.Html)
        End Sub

    End Class
End Namespace
