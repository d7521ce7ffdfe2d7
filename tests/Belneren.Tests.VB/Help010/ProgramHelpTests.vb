Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace Help010
    ' The help of a program (010): its toolbar's help button opens /help/help.aspx?pid=&pgid=, whose main
    ' frame (Conten.aspx) shows the texts that the designer's help maintenance (019 GEN0201) writes: the
    ' program's description (apmodel.playmemo) and its help items (xmldata aphelp, by codetype, porder).
    Public Class ProgramHelpTests

        <Fact>
        Public Sub ProgramHelpShowsTheTextsOfTheHelpMaintenance()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim page As SitePage = MenuProgram.Open("SAMPLESTA", cookies)
            Dim button As Match = Regex.Match(page.Html, "window\.open\('\.\./help/(help\.aspx\?[^']*)'")
            Assert.True(button.Success, page.Html)
            Dim help As New SitePage("/help/" & WebUtility.HtmlDecode(button.Groups(1).Value), cookies)
            Dim pid As String = Regex.Match(help.Html, "id=pid value=""([^""]*)""").Groups(1).Value
            Dim pgid As String = Regex.Match(help.Html, "id=pgid value=""([^""]*)""").Groups(1).Value
            ' the page's script opens the main frame on Conten.aspx?pid=&pgid=
            Dim main As New SitePage("/help/Conten.aspx?pid=" & pid & "&pgid=" & pgid, cookies)
            Assert.Contains("<h3>Sample totals by name and code</h3>", main.Html)
            Assert.Matches("<p>Totals of the quantities of Sample[^<]*</p><div>Pick two fields[^<]*</div><div>Each cell is the total", main.Html)
        End Sub

    End Class
End Namespace
