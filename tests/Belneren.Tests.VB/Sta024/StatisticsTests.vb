Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace Sta024
    ' Statistics (024 /sta/ReportForm.aspx): the program SAMPLESTA (page type 04, container pghandles) totals
    ' sample's qty in a cross-tab whose rows and columns are two of its query fields, with row, column
    ' and grand totals (PgSqlAnlayzer on DatabaseType=pgsql).
    Public Class StatisticsTests

        ' The cells of the report table, a row a line, cells joined by "|".
        Private Shared Function Cells(ByVal html As String) As String
            Dim table As String = Regex.Match(html, "<table id=""ReportTable""[\s\S]*?</table>").Value
            Dim s As String = ""
            For Each row As Match In Regex.Matches(table, "<tr[^>]*>([\s\S]*?)</tr>")
                For Each cell As Match In Regex.Matches(row.Groups(1).Value, "<td[^>]*>([^<]*)</td>")
                    s &= WebUtility.HtmlDecode(cell.Groups(1).Value) & "|"
                Next
                s &= vbLf
            Next
            Return s
        End Function

        <Fact>
        Public Sub StatisticsProgramShowsTheCrossTabOfTheRowsWithTotals()
            Dim run As String = MenuProgram.Rows({"A", "north", "2"}, {"B", "north", "3"}, {"C", "south", "5"})
            Dim page As SitePage = MenuProgram.Open("SAMPLESTA", ProgramContainerTests.LoggedIn())
            Assert.Contains("<option value=""name"">Name</option>", page.Html)
            ' what the page's script posts: the first two query fields picked are the row and the column
            page.PostBack("code", run, "endcode", run & "Z", "AllQueryField", "code", "AllQueryField", "name", "SumField", "qty",
                          "fieldV", "name", "fieldH", "code", "SumField_Value", "qty", "titletxtbox", "Totals",
                          "btnhandle1$buttonclick", "qry", "btnhandle1$btnquery.x", "1", "btnhandle1$btnquery.y", "1")
            Dim report As String = Cells(page.Html)
            Assert.Contains("Name|" & run & "A|" & run & "B|" & run & "C|合計|" & vbLf, report)
            Assert.Contains("north|2.00|3.00|0|5.00|" & vbLf, report)
            Assert.Contains("south|0|0|5.00|5.00|" & vbLf, report)
            Assert.Contains("小計|2.00|3.00|5.00|10.00|" & vbLf, report)
        End Sub

        ' A stored value with a "<" in it stands as text in its row header, and a range criterion given
        ' only its start shows in the report's query line.
        <Fact>
        Public Sub StoredValuesShowAsTextAndAStartOnlyRangeShowsInTheQueryLine()
            Dim run As String = MenuProgram.Rows({"A", "qty<5", "2"})
            Dim page As SitePage = MenuProgram.Open("SAMPLESTA", ProgramContainerTests.LoggedIn())
            page.PostBack("code", run, "endcode", "", "name", "qty<5", "AllQueryField", "code", "AllQueryField", "name", "SumField", "qty",
                          "fieldV", "name", "fieldH", "code", "SumField_Value", "qty", "titletxtbox", "Stored values",
                          "btnhandle1$buttonclick", "qry", "btnhandle1$btnquery.x", "1", "btnhandle1$btnquery.y", "1")
            Dim report As String = Cells(page.Html)
            Assert.Contains("qty<5|", report)
            Assert.Contains("至Code:" & run & "~", report)
        End Sub

        ' A criterion passed in the address (as a next-level link of another report passes it) shows in
        ' its box, so that the query posts it back.
        <Fact>
        Public Sub ACriterionPassedInTheAddressShowsInItsBox()
            Dim page As New SitePage("/sta/ReportForm.aspx?gid=SAMPLESTA&name=north", ProgramContainerTests.LoggedIn())
            Assert.Equal("north", Gen019.BrowserForm.Value(page.Html, "name"))
        End Sub

    End Class
End Namespace
