Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Xunit

Namespace Help010
    ' The online help /help/ (010) on the running site: the topic tree of the processes and programs
    ' (xmldata approcess/apmodel) and a page of its own (main/*.htm), or the system overview.
    Public Class HelpTests
        <Fact>
        Public Sub TopicListsEachProcessWithItsPrograms()
            Dim page As New SitePage("/help/topic.aspx")
            Dim html As String = WebUtility.HtmlDecode(page.Html)
            Assert.Contains("OpenMainChild('pop','pop0301')", html)
            Assert.Contains("id=""TB_pop""", html)
        End Sub

        <Theory>
        <InlineData("?pid=main&pgid=userhelp", "/help/main/userhelp.htm")>
        <InlineData("?pid=pop", "/help/main/system.htm")>
        Public Sub ContenOpensTheProgramsPageOrTheOverview(ByVal query As String, ByVal target As String)
            Dim request As HttpWebRequest = CType(WebRequest.Create(SitePage.Site & "/help/Conten.aspx" & query), HttpWebRequest)
            request.AllowAutoRedirect = False
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Assert.Equal(target, New Uri(New Uri(SitePage.Site & "/help/"), response.Headers("Location")).AbsolutePath)
            End Using
        End Sub

        ' help.aspx handles Load once (markup AutoEventWireup="false" with the code's Handles MyBase.Load).
        <Fact>
        Public Sub HelpWritesTheProgramOfItsFramesOnce()
            Dim page As New SitePage("/help/help.aspx?pid=POP&pgid=pop0301")
            Assert.Single(Regex.Matches(page.Html, "<input type=hidden id=pgid value=""pop0301"">"))
        End Sub
    End Class
End Namespace
