Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace Gen019
    ''' <summary>
    ''' The designer's programs of the GEN menu 01, and the wizard (019 genw01 → genw_model1 →
    ''' genw_modelg1/genw_modelg1g → genw_fieldg) from genw01, the page its program frames, on the
    ''' running site behind the login.
    ''' </summary>
    Public Class WizardTests

        ' A program as its user opens it: its link in the menu, its container, the container's frames.
        Friend Shared Function Frames(ByVal cookies As CookieContainer, ByVal pid As String, ByVal menuCode As String, ByVal pgid As String) As String()
            ' The menu page is fetched as "apmenu" when menuCode is empty and as "apmodel" with
            ' that code otherwise. The pattern finds the loadpg call whose second argument is pgid
            ' and captures the container file under ../common/. pgid goes into the pattern as it
            ' stands.
            Dim link As Match = Regex.Match(ProgramContainerTests.Menu(cookies, pid, IIf(menuCode = "", "apmenu", "apmodel"), menuCode), "loadpg\('\.\./common/([^']*)','" & pgid & "'")
            ' The test fails here with a message naming the program and system when the menu has
            ' no link for pgid.
            Assert.True(link.Success, pgid & " is not in the menu of " & pid)
            ' The container is opened with pgid in its query string, just as the menu's loadpg
            ' link passes it.
            Dim container As New SitePage("/common/" & link.Groups(1).Value & "?pgid=" & pgid, cookies)
            Dim found As New List(Of String)
            ' Each iframe src in the container is captured, in markup order. Callers rely on that
            ' order when they compare pages(0) and pages(1).
            For Each m As Match In Regex.Matches(container.Html, "<iframe [^>]*src=""([^""]*)""")
                ' The src is HTML-decoded first, so &amp; becomes &. It is then resolved against
                ' the site's /common/ folder: "headgrid.aspx?gid=Xg" becomes
                ' "/common/headgrid.aspx?gid=Xg" and "../gen/genw01.aspx" becomes
                ' "/gen/genw01.aspx". Only the path and query are kept, in the form SitePage
                ' takes.
                found.Add(New Uri(New Uri(SitePage.Site & "/common/"), WebUtility.HtmlDecode(m.Groups(1).Value)).PathAndQuery)
            Next
            Return found.ToArray
        End Function

        ' The designer page that a GEN program frames (apmodelg.formpage).
        Friend Shared Function Open(ByVal cookies As CookieContainer, ByVal pgid As String) As SitePage
            ' Designer programs belong to system GEN and are listed under menu code 01.
            Dim pages() As String = Frames(cookies, "GEN", "01", pgid)
            ' A designer program must frame exactly one page; the failure message lists every
            ' frame found.
            Assert.True(pages.Length = 1, pgid & " frames " & String.Join(",", pages))
            Return New SitePage(pages(0), cookies)
        End Function

        Private Shared Function Label(ByVal html As String) As String
            ' Returns the text inside the element with id="Label1", up to the next tag. It returns
            ' an empty string when there is no such element, because an unmatched group's Value is
            ' "".
            Return Regex.Match(html, "id=""Label1""[^>]*>([^<]*)<").Groups(1).Value
        End Function

        ''' <summary>
        ''' Each case pairs a designer program with text that its framed page must contain.
        ''' </summary>
        <Theory>
        <InlineData("genw01", "第一步：选择或新增系统")>
        <InlineData("genw02", "第一步：选择或新增系统")>
        <InlineData("genw03", "系统还未激活")>
        <InlineData("SpecFrame", "SpecGrid.aspx")>
        <InlineData("SpecTable", "SpecHandle.aspx?mode=table")>
        <InlineData("GenSource", "btn_Execute")>
        Public Sub DesignerProgramsOpenFromTheGenMenu(ByVal pgid As String, ByVal text As String)
            Dim page As SitePage = Open(ProgramContainerTests.LoggedIn(), pgid)
            Assert.Contains(text, page.Html)
            ' A page that reported an exception would contain "exceptionMessage", even if the
            ' expected text also appeared.
            Assert.DoesNotContain("exceptionMessage", page.Html)
        End Sub

        <Fact>
        Public Sub WizardCreatesAProcessAndAProgramWithItsGroupsAndFieldsThatOpensFromTheMenu()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            ' The system code is "W" plus five uppercase hex digits of a new GUID, for example
            ' "W3F9A1", so each run creates a new system. The program code adds "01", giving
            ' "W3F9A101".
            Dim pid As String = "W" & Guid.NewGuid().ToString("N").Substring(0, 5).ToUpper
            Dim pgid As String = pid & "01"
            Dim step1 As New SitePage("/gen/genw01.aspx", cookies)
            ' The step's fields are posted along with btnsave and its caption as the submit
            ' button. The step-two heading in the response shows that step one accepted the new
            ' system.
            step1.PostBack("pid", pid, "name", "wizard " & pid, "porder", "9", "btnsave", "下一步")
            Assert.Contains("第二步：新增程序", step1.Html)

            Dim step2 As New SitePage("/gen/genw_model1.aspx?pid=" & pid, cookies)
            ' Step two shows the new system's name, which shows that step one saved it.
            Assert.Contains("wizard " & pid, step2.Html)
            ' The new program gets codept 01, main table apcodeb and no sub table. Its next-step
            ' link is written in an href, so its & appears encoded as &amp;.
            step2.PostBack("pgid", pgid, "name", "program " & pgid, "codept", "01", "tbnamem", "apcodeb", "tbnames", "", "porder", "1", "Btn1", "下一步")
            Assert.Contains("genw_modelg1g.aspx?pid=" & pid & "&amp;pgid=" & pgid, step2.Html)

            Dim groups As New SitePage("/gen/genw_modelg1g.aspx?pid=" & pid & "&pgid=" & pgid, cookies)
            ' The groups step lists two groups, gid pgid+"g" and pgid+"f" (for example W3F9A101g).
            ' Each is followed by further query parameters.
            Assert.Contains("&gid=" & pgid & "g&", groups.Html)
            Assert.Contains("&gid=" & pgid & "f&", groups.Html)
            groups.PostBack("Btn1", "下一步")
            ' After the post, the link to the fields step appears with a plain &, unlike the href
            ' checked in step two.
            Assert.Contains("genw_fieldg.aspx?pid=" & pid & "&pgid=" & pgid, groups.Html)

            Dim fields As New SitePage("/gen/genw_fieldg.aspx?pid=" & pid & "&pgid=" & pgid, cookies)
            ' The fields step links field code of the g group to gen01fieldg and field otherid of
            ' the f group to gen01fieldf.
            Assert.Contains("gen01fieldg.aspx?pid=" & pid & "&pgid=" & pgid & "&gid=" & pgid & "g&fid=code", fields.Html)
            Assert.Contains("gen01fieldf.aspx?pid=" & pid & "&pgid=" & pgid & "&gid=" & pgid & "f&fid=otherid", fields.Html)

            ' The container frames the generic pages of its two groups.
            Dim pages() As String = Frames(cookies, pid, "", pgid)
            ' An empty menu code makes Frames read the system's apmenu, where the new program is
            ' linked.
            Assert.Equal(2, pages.Length)
            Assert.StartsWith("/common/headgrid.aspx?gid=" & pgid & "g", pages(0))
            Assert.StartsWith("/common/headform.aspx?gid=" & pgid & "f", pages(1))
        End Sub

        ' The information-search wizard makes a codept 04 program: one statistics group (tj) named
        ' after the program, set in gen02modelg, in the menu through the analysis container.
        <Fact>
        Public Sub InformationSearchWizardCreatesAnAnalysisProgram()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            ' The "I" prefix keeps these systems apart from the "W" systems of the other wizard
            ' test.
            Dim pid As String = "I" & Guid.NewGuid().ToString("N").Substring(0, 5).ToUpper
            Dim pgid As String = pid & "01"
            Dim step1 As New SitePage("/gen/genw02.aspx", cookies)
            step1.PostBack("pid", pid, "name", "search " & pid, "porder", "9", "btnsave", "下一步")
            Dim step2 As New SitePage("/gen/genw_model2.aspx?pid=" & pid, cookies)
            ' No codept is posted; the step itself gives the program its page type.
            step2.PostBack("pgid", pgid, "name", "analysis " & pgid, "tbnamem", "apcodeb", "porder", "1", "Btn1", "下一步")
            Assert.Contains("genw_modelg2g.aspx?pid=" & pid & "&amp;pgid=" & pgid, step2.Html)

            Dim groups As New SitePage("/gen/genw_modelg2g.aspx?pid=" & pid & "&pgid=" & pgid, cookies)
            ' The single group's gid is pgid itself with no suffix, as the closing quote after it
            ' shows.
            Assert.Contains("gen02modelg.aspx?pid=" & pid & "&amp;pgid=" & pgid & "&amp;gid=" & pgid & "'", groups.Html)
            groups.PostBack("Btn1", "下一步")
            Assert.Contains("genw_fieldg.aspx?pid=" & pid & "&pgid=" & pgid, groups.Html)
            ' The program is linked in the menu through the pghandles.aspx container.
            Assert.Matches("loadpg\('\.\./common/pghandles\.aspx','" & pgid & "'", ProgramContainerTests.Menu(cookies, pid, "apmenu", ""))
        End Sub

        ' Each step answers an empty required field with its own message and stays where it is.
        <Fact>
        Public Sub WizardStepWithAnEmptyRequiredFieldShowsItsMessage()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim step1 As New SitePage("/gen/genw01.aspx", cookies)
            ' With both fields empty, the system-code message is shown, so that field is checked
            ' before the name.
            step1.PostBack("pid", "", "name", "", "btnsave", "下一步")
            Assert.Equal("请选择或输入系统代号!", Label(step1.Html))
            step1.PostBack("pid", "WX", "name", "", "btnsave", "下一步")
            Assert.Equal("请输入系统名称!", Label(step1.Html))

            ' Step two is opened for the existing system ACT, so only its own fields are under
            ' test.
            Dim step2 As New SitePage("/gen/genw_model1.aspx?pid=ACT", cookies)
            step2.PostBack("pgid", "", "name", "x", "codept", "01", "tbnamem", "apcodeb", "Btn1", "下一步")
            Assert.Equal("请输入程序代码!", Label(step2.Html))
            ' With a program code given and the name empty, the program-name message is shown.
            step2.PostBack("pgid", "WX01", "name", "", "codept", "01", "tbnamem", "apcodeb", "Btn1", "下一步")
            Assert.Equal("请输入程序名称!", Label(step2.Html))
        End Sub

    End Class
End Namespace
