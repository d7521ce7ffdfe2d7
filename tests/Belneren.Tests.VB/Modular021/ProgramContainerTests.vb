Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC

Namespace Modular021
    ' The program containers (/common/pghandle*.aspx?pgid=) and the generic runtime pages of 021 on the
    ' running site, behind the login (LoginInSystem, as the login page's script calls it). SAMPLE is a
    ' program defined only in the metadata (xmldata apmodel/apmodelg/apfield, table sample), page type 01.
    Public Class ProgramContainerTests

        Friend Shared Function LoggedIn() As CookieContainer
            Dim cookies As New CookieContainer
            ' The body mirrors what the login page's script sends. ASP.NET page methods wrap their
            ' result in "d", so only the JSON {"d":true} counts as a login. Anything else fails
            ' the test here, so no later page is ever requested without a session.
            Assert.Equal("{""d"":true}", PageMethod("/EIPFREE/Login.aspx/LoginInSystem", "{""Userid"":""admin"",""userpwd"":""admin"",""LicenseKey"":"""",""LgType"":""zh-tw"",""VerifyCode"":"""",""_StoreId"":""""}", cookies))
            Return cookies
        End Function

        ' The EIPFREE menu (005 getMenus) of a process: the loadpg links of its programs.
        Friend Shared Function Menu(ByVal cookies As CookieContainer, ByVal pid As String, ByVal tbName As String, ByVal menuCode As String) As String
            ' The answer is the menu markup, unescaped. Its
            ' loadpg('../common/<container>','<pgid>',...) links are what the tests match. tbName
            ' "apmenu" with an empty code gives the module's first group; callers pass "apmodel"
            ' and a group code for each further group.
            Return PageMethod("/EIPFREE/Default.aspx/getMenus", "{""pid"":""" & pid & """,""tbName"":""" & tbName & """,""apMenuCode"":""" & menuCode & """}", cookies)
        End Function

        ' A page method of the site called as the pages' scripts call it (JSON), its answer unescaped.
        Friend Shared Function PageMethod(ByVal path As String, ByVal json As String, ByVal cookies As CookieContainer) As String
            ' The caller's cookie container carries the session cookie, so every call made with it
            ' runs as the same logged-in user.
            Dim request As HttpWebRequest = CType(WebRequest.Create(SitePage.Site & path), HttpWebRequest)
            request.CookieContainer = cookies
            request.Method = "POST"
            request.ContentType = "application/json; charset=utf-8"
            ' The JSON is encoded as UTF-8 to agree with the charset in the content type.
            Dim body() As Byte = Encoding.UTF8.GetBytes(json)
            ' The body must be written and its stream closed before GetResponse, which sends the
            ' request. A non-success status surfaces there as a WebException and fails the calling
            ' test.
            Using s As IO.Stream = request.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
            Using response As WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
                Return Regex.Unescape(reader.ReadToEnd())
            End Using
        End Function

        ''' <summary>
        ''' Returns the text of the first element with id="msg", HTML-decoded. A page without one
        ''' gives "", because a failed match's group value is empty.
        ''' </summary>
        Private Shared Function Message(ByVal html As String) As String
            Return WebUtility.HtmlDecode(Regex.Match(html, "id=""msg""[^>]*>([^<]*)<").Groups(1).Value)
        End Function

        ''' <summary>
        ''' Joins the link texts of grid rows that open SAMPLEf by code, each followed by ";". One
        ''' row T1 gives "T1;", and no rows give "". The href is matched with &amp;amp; because the
        ''' grid writes its ampersands encoded.
        ''' </summary>
        Private Shared Function Codes(ByVal html As String) As String
            Dim s As String = ""
            For Each m As Match In Regex.Matches(html, "<a[^>]*href=""headform\.aspx\?gid=SAMPLEf&amp;code=[^""]*""[^>]*>([^<]*)</a>")
                s &= m.Groups(1).Value & ";"
            Next
            Return s
        End Function

        ' The POP module's menu (005 getMenus) links SAMPLE to its container, which shows the common pages.
        <Fact>
        Public Sub MetadataOnlyProgramOpensInPghandle1WithTheCommonPages()
            Dim cookies As CookieContainer = LoggedIn()
            Dim links As String = Menu(cookies, "POP", "apmenu", "")
            ' The pgid must be the second loadpg argument; the first, captured, is the container
            ' page under /common/.
            Dim link As Match = Regex.Match(links, "loadpg\('\.\./common/([^']*)','SAMPLE'")
            Assert.True(link.Success, links)
            Dim page As New SitePage("/common/" & link.Groups(1).Value & "?pgid=SAMPLE", cookies)
            Assert.Contains("<iframe name=""headgrid"" id=""headgrid"" src=""headgrid.aspx?gid=SAMPLEg""", page.Html)
            ' npg=newload makes the framed form open empty; &amp; is how the attribute holds the
            ' ampersand.
            Assert.Contains("<iframe name=""headform"" id=""headform"" src=""headform.aspx?gid=SAMPLEf&amp;npg=newload""", page.Html)
        End Sub

        ' The programs of the repo that ship their own pages (/ACT/<gid>.aspx), one per container kind their
        ' page type (apmodel.codept) gives: 01 pghandle1, 02 pghandle2 (head and body), 03 pghandleb (batch),
        ' 05 pghandler (report).
        <Theory>
        <InlineData("pghandle1", "ACT010101", "headgrid=../ACT/ACT010101g.aspx?gid=ACT010101g;headform=../ACT/ACT010101f.aspx?gid=ACT010101f&npg=newload;")>
        <InlineData("pghandle2", "act010220", "headgrid=../ACT/act010220g.aspx?gid=act010220g;headform=../ACT/act010220f.aspx?gid=act010220f&npg=newload;bodygrid=../ACT/act010220bg.aspx?gid=act010220bg;bodyform=../ACT/act010220bf.aspx?gid=act010220bf&npg=newload;")>
        <InlineData("pghandleb", "ACT010105", "batch=../ACT/ACT010105.aspx?gid=ACT010105;")>
        <InlineData("pghandler", "ACT010301", "report=../ACT/ACT010301.aspx?gid=ACT010301;")>
        Public Sub ProgramWithItsOwnPagesOpensThemInItsContainer(ByVal container As String, ByVal pgid As String, ByVal frames As String)
            Dim cookies As CookieContainer = LoggedIn()
            Dim page As New SitePage("/common/" & container & ".aspx?pgid=" & pgid, cookies)
            Dim found As String = ""
            ' Frames are concatenated in page order as "name=src;", so the expected string also
            ' checks their order and count.
            For Each m As Match In Regex.Matches(page.Html, "<iframe name=""([^""]*)"" id=""[^""]*"" src=""([^""]*)""")
                found &= m.Groups(1).Value & "=" & WebUtility.HtmlDecode(m.Groups(2).Value) & ";"
            Next
            Assert.Equal(frames, found)
            ' Only the first frame's src is opened. That src is relative to /common/, so prefixing
            ' /common/ gives the address the frame itself loads.
            Dim first As New SitePage("/common/" & Regex.Match(frames, "=([^;]*);").Groups(1).Value, cookies)
            Assert.DoesNotContain("exceptionMessage", first.Html)
        End Sub

        <Fact>
        Public Sub UnknownPgidSaysSo()
            Dim page As New SitePage("/common/pghandle1.aspx?pgid=NOSUCHPG", LoggedIn())
            ' A pgid with no metadata yields no frames, only a message element that names it.
            Assert.DoesNotContain("<iframe", page.Html)
            Assert.Matches("class=""msg"">[^<]*NOSUCHPG", page.Html)
        End Sub

        <Fact>
        Public Sub MetadataOnlyProgramAddsListsQueriesSavesAndDeletesARow()
            Dim cookies As CookieContainer = LoggedIn()
            Dim form As New SitePage("/common/headform.aspx?gid=SAMPLEf&npg=newload", cookies)
            ' Saving through the empty form inserts the row T1. The form then shows the save
            ' message that Message reads.
            form.PostBack("code", "T1", "name", "test row", "qty", "2", "btnupdate", "save")
            Assert.Equal("存檔完成", Message(form.Html))

            Dim grid As New SitePage("/common/headgrid.aspx?gid=SAMPLEg", cookies)
            grid.PostBack("code", "T1", "name", "", "btnquery", "query")
            Assert.Equal("T1;", Codes(grid.Html))
            ' A name part "test r" still lists T1, so the name query matches partial text, while
            ' an unknown name lists nothing.
            grid.PostBack("code", "", "name", "test r", "btnquery", "query")
            Assert.Equal("T1;", Codes(grid.Html))
            grid.PostBack("code", "", "name", "no such name", "btnquery", "query")
            Assert.Equal("", Codes(grid.Html))

            ' The key is quoted in the address, as the grid's links pass it.
            Dim edit As New SitePage("/common/headform.aspx?gid=SAMPLEf&code='T1'", cookies)
            ' Either attribute order is accepted, since the test does not depend on how the page
            ' writes its input.
            Assert.Matches("value=""test row""[^>]*name=""name""|name=""name""[^>]*value=""test row""", edit.Html)
            edit.PostBack("code", "T1", "name", "changed", "qty", "3", "btnupdate", "save")
            Assert.Equal("存檔完成", Message(edit.Html))
            ' Reloading shows the stored value, not the value the postback echoed.
            edit = New SitePage("/common/headform.aspx?gid=SAMPLEf&code='T1'", cookies)
            Assert.Matches("value=""changed""[^>]*name=""name""|name=""name""[^>]*value=""changed""", edit.Html)

            edit.PostBack("code", "T1", "name", "changed", "qty", "3", "btndelete", "delete")
            grid = New SitePage("/common/headgrid.aspx?gid=SAMPLEg", cookies)
            grid.PostBack("code", "T1", "name", "", "btnquery", "query")
            ' An empty result proves the delete. It also leaves no T1 behind for the next run of
            ' this test.
            Assert.Equal("", Codes(grid.Html))
        End Sub

        ' A number field of the grid queried with like (gen01fieldg: isquery, codeqr 08): the grid lists the row
        ' whose qty holds the digits typed.
        <Fact>
        Public Sub NumberFieldQueriedWithLikeListsItsRow()
            Dim cookies As CookieContainer = LoggedIn()
            Const Field As String = "/gen/gen01fieldg.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEg&fid=qty"
            ' Marks qty as a query field with codeqr 08, which makes the grid match the typed
            ' digits by like.
            Gen019.BrowserForm.Submit(New SitePage(Field, cookies), "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "Isquery", "on", "codeqr", "08")
            Dim form As New SitePage("/common/headform.aspx?gid=SAMPLEf&npg=newload", cookies)
            form.PostBack("code", "T4", "name", "like row", "qty", "7319", "btnupdate", "save")
            Try
                Dim grid As New SitePage("/common/headgrid.aspx?gid=SAMPLEg", cookies)
                ' "731" lists T4, whose qty 7319 contains those digits.
                grid.PostBack("code", "", "name", "", "qty", "731", "btnquery", "query")
                Assert.Equal("T4;", Codes(grid.Html))
            Finally
                ' The Finally block always posts the field again with Isquery as Nothing and
                ' codeqr empty, undoing the settings made above, and deletes T4, even when the
                ' assert fails.
                Gen019.BrowserForm.Submit(New SitePage(Field, cookies), "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "Isquery", Nothing, "codeqr", "")
                ' Call is needed because a VB statement cannot begin with a New expression.
                Call New SitePage("/common/headform.aspx?gid=SAMPLEf&code='T4'", cookies).PostBack("code", "T4", "name", "like row", "qty", "7319", "btndelete", "delete")
            End Try
        End Sub

        ' The older detail form (bodyform.aspx with the btnhandleb toolbar) saves through ModularService.GetDbService,
        ' which gives PgSqlDB for DatabaseType=pgsql.
        <Fact>
        Public Sub OldBodyFormSavesARowOnPostgreSql()
            Dim cookies As CookieContainer = LoggedIn()
            Dim form As New SitePage("/common/bodyform.aspx?gid=SAMPLEf&npg=newload", cookies)
            ' The toolbar's image button posts its click as .x/.y coordinates, and
            ' btnhandle1$buttonclick names the action "upd".
            form.PostBack("code", "T2", "name", "body form", "qty", "1", "btnhandle1$buttonclick", "upd", "btnhandle1$btnupdate.x", "1", "btnhandle1$btnupdate.y", "1")
            Assert.DoesNotContain("exceptionMessage", form.Html)
            Dim grid As New SitePage("/common/headgrid.aspx?gid=SAMPLEg", cookies)
            grid.PostBack("code", "T2", "name", "", "btnquery", "query")
            ' The row saved by bodyform is found through headgrid, since both pages work on
            ' SAMPLE's table.
            Assert.Equal("T2;", Codes(grid.Html))
            Dim edit As New SitePage("/common/headform.aspx?gid=SAMPLEf&code='T2'", cookies)
            ' The row is deleted through headform so T2 does not remain for the next run.
            edit.PostBack("code", "T2", "name", "body form", "qty", "1", "btndelete", "delete")
        End Sub

    End Class
End Namespace
