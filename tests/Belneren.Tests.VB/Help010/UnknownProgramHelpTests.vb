Imports System.Net
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace Help010
    ' 010's help of a program that the metadata does not hold (a help link of a program since deleted):
    ' Conten.aspx sends the logged-in user to the system overview (main/system.htm) instead of a 500.
    Public Class UnknownProgramHelpTests

        <Fact>
        Public Sub HelpOfAnUnknownProgramShowsTheSystemOverview()
            Dim request As HttpWebRequest = CType(WebRequest.Create(SitePage.Site & "/help/Conten.aspx?pid=POP&pgid=NOSUCH"), HttpWebRequest)
            request.CookieContainer = ProgramContainerTests.LoggedIn()
            request.AllowAutoRedirect = False
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Assert.Equal("/help/main/system.htm", New Uri(New Uri(SitePage.Site & "/help/"), response.Headers("Location")).AbsolutePath)
            End Using
        End Sub

    End Class
End Namespace
