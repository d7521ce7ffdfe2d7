Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace Sta024
    ' A statistics cell's drill-down: the designer gives SAMPLESTA's total qty a next-level link (gen02field's
    ' NextLevelLink, the form SetNextLevelLinkSta writes for a grid: ../common/headgrid.aspx?gid=&), each
    ' cell of the cross-tab links it with its row and column values (iAnalyzer.GetTrueUrl), and the grid
    ' that the link opens (021 headgrid) lists the rows of those values. The link is taken off again.
    Public Class DrillDownTests

        Private Const Field As String = "/gen/gen02field.aspx?pid=POP&pgid=SAMPLESTA&gid=SAMPLESTA&fid=qty"

        <Fact>
        Public Sub StatisticsCellLinkListsTheRowsOfItsCell()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim run As String = MenuProgram.Rows({"A", "north", "2"}, {"B", "north", "3"}, {"C", "south", "5"})
            Gen019.BrowserForm.Submit(New SitePage(Field, cookies), "NextLevelLink", "../common/headgrid.aspx?gid=SAMPLEg&", "NextLevelLink2", "../common/headgrid.aspx?gid=SAMPLEg&", "btnSave", "存檔")
            Try
                Dim page As SitePage = MenuProgram.Open("SAMPLESTA", cookies)
                page.PostBack("code", run, "endcode", run & "Z", "AllQueryField", "code", "AllQueryField", "name", "SumField", "qty",
                              "fieldV", "name", "fieldH", "code", "SumField_Value", "qty", "titletxtbox", "Drill-down",
                              "btnhandle1$buttonclick", "qry", "btnhandle1$btnquery.x", "1", "btnhandle1$btnquery.y", "1")
                Dim cell As Match = Regex.Match(page.Html, "<a href=""([^""]*name=north&(?:amp;)?code=" & run & "B&[^""]*)"">3\.00</a>")
                Assert.True(cell.Success, page.Html)
                Dim grid As New SitePage(New Uri(New Uri(SitePage.Site & "/sta/"), WebUtility.HtmlDecode(cell.Groups(1).Value)).PathAndQuery, cookies)
                Assert.Equal(run & "B;", String.Join("", Regex.Matches(grid.Html, ">(" & run & "\w)</a>").Cast(Of Match).Select(Function(m) m.Groups(1).Value & ";")))
            Finally
                Gen019.BrowserForm.Submit(New SitePage(Field, cookies), "NextLevelLink", "", "NextLevelLink2", "", "btnSave", "存檔")
            End Try
        End Sub

    End Class
End Namespace
