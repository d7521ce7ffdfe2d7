Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC

Namespace Modular021
    ' The programs of the EIPFREE menu on the running site, opened as the menu opens them: the link that
    ' 005 getMenus gives (loadpg('../common/pghandle*.aspx','<pgid>')), the container, then the pages it
    ' frames, behind the login as the seeded admin.
    Public Class MenuProgramTests
        Private ReadOnly cookies As CookieContainer = ProgramContainerTests.LoggedIn()

        ' pgid -> container of every program of the module's menu (its first group, then each group).
        Private Function MenuLinks(ByVal pid As String) As Dictionary(Of String, String)
            Dim first As String = ProgramContainerTests.Menu(cookies, pid, "apmenu", "")
            Dim html As String = first
            For Each code As Match In Regex.Matches(first, "clickSubMenu\('[^']*','([^']*)'\)")
                html &= ProgramContainerTests.Menu(cookies, pid, "apmodel", code.Groups(1).Value)
            Next
            Dim links As New Dictionary(Of String, String)
            For Each m As Match In Regex.Matches(html, "loadpg\('\.\./common/([^']*)','([^']*)'")
                links(m.Groups(2).Value) = m.Groups(1).Value
            Next
            Return links
        End Function

        ' The frames of a program's container as "name=src;" and the container page.
        Private Function ContainerFrames(ByVal container As String, ByVal pgid As String) As String
            Dim page As New SitePage("/common/" & container & "?pgid=" & pgid, cookies)
            Dim found As String = ""
            For Each m As Match In Regex.Matches(page.Html, "<iframe name=""([^""]*)"" id=""[^""]*"" src=""([^""]*)""")
                found &= m.Groups(1).Value & "=" & WebUtility.HtmlDecode(m.Groups(2).Value) & ";"
            Next
            Return found
        End Function

        Private Shared Function Path(ByVal src As String) As String
            Return IIf(src.StartsWith("../"), src.Substring(2), "/common/" & src)
        End Function

        ' Every program of a module's menu opens in its container with at least one page, and every page
        ' answers without a server error, an alert or an error text in a generic page.
        <Theory>
        <InlineData("ACT")>
        <InlineData("ASS")>
        <InlineData("INC")>
        <InlineData("CRM")>
        <InlineData("POR")>
        <InlineData("SOR")>
        Public Sub EveryProgramOfTheModuleMenuOpensItsPagesWithoutError(ByVal pid As String)
            Dim programs As Dictionary(Of String, String) = MenuLinks(pid)
            Assert.NotEmpty(programs)
            For Each program As KeyValuePair(Of String, String) In programs
                Dim frames As String = ContainerFrames(program.Value, program.Key)
                Assert.True(frames <> "", program.Key & " opens no page")
                For Each src As Match In Regex.Matches(frames, "=([^;]*);")
                    Dim page As New SitePage(Path(src.Groups(1).Value), cookies)
                    Assert.False(page.Html.Contains("alert("), program.Key & ": " & src.Groups(1).Value)
                    Dim msg As String = WebUtility.HtmlDecode(Regex.Match(page.Html, "id=""msg""[^>]*>([^<]*)<").Groups(1).Value)
                    Assert.True(msg = "" Or msg = "查無資料!", program.Key & ": " & src.Groups(1).Value & ": " & msg)
                Next
            Next
        End Sub

        ' The program's own pages as apmodelg.formpage names them (relative to /<pid>/, or another folder
        ' by ../), /<pid>/<gid>.aspx, else the generic page; the group types b, r and bf included.
        <Theory>
        <InlineData("POR", "por0201", "headgrid=../PurchaseOrder/por0201g.aspx?gid=por0201g;headform=../PurchaseOrder/por0201f.aspx?gid=por0201f&npg=newload;bodygrid=bodygrid.aspx?gid=por0201bg;")>
        <InlineData("POR", "por0302", "report=../PurchaseOrder/por0302.aspx?gid=por0302;")>
        <InlineData("INC", "INC010201", "headgrid=../INC/INC010201g.aspx?gid=inc010201g;headform=../INC/INC010201f.aspx?gid=inc010201f&npg=newload;")>
        <InlineData("ASS", "ass0108", "headgrid=../ASS/ass0108g.aspx?gid=ass0108g;headform=../ASS/ass0108f.aspx?gid=ass0108f&npg=newload;bodyform=../ASS/ass0108sf.aspx?gid=ass0108bf&npg=newload;")>
        <InlineData("ASS", "ass0203", "batch=../ASS/ass0203.aspx?gid=ass0203;")>
        <InlineData("POP", "pop0301", "report=../CrReport/CrReportViewer.aspx?gid=pop0301;")>
        <InlineData("POP", "pop0302", "report=../ExReport/ReportExcel.aspx?gid=pop0302;")>
        Public Sub ProgramOpensThePagesItsMetadataNames(ByVal pid As String, ByVal pgid As String, ByVal frames As String)
            Assert.Equal(frames, ContainerFrames(MenuLinks(pid)(pgid), pgid))
        End Sub

        ' A master form framed by its container opens empty (npg=newload): no query without a key, so
        ' no "Parameter '@groupid' must have its value set" alert.
        <Theory>
        <InlineData("ACT", "ACT010101")>
        <InlineData("ASS", "ass0204")>
        <InlineData("INC", "INC010104")>
        <InlineData("POR", "por0205")>
        <InlineData("SOR", "SYJ0205")>
        Public Sub EmptyMasterFormOpensWithoutAlert(ByVal pid As String, ByVal pgid As String)
            Dim src As String = Regex.Match(ContainerFrames(MenuLinks(pid)(pgid), pgid), "headform=([^;]*);").Groups(1).Value
            Assert.EndsWith("&npg=newload", src)
            Assert.DoesNotContain("alert(", New SitePage(Path(src), cookies).Html)
        End Sub

        ' The address look-up of the order form lists the addresses of the customer chosen in it: the
        ' form hands the customer on (&custid=) and QueryHandle fills @@custid#r@@ of the look-up's SQL.
        <Fact>
        Public Sub LookUpWithAParentValueListsItsRows()
            Dim src As String = Regex.Match(ContainerFrames(MenuLinks("POR")("por0201"), "por0201"), "headform=([^;]*);").Groups(1).Value
            Dim form As New SitePage(Path(src), cookies)
            form.PostBack("__EVENTTARGET", "", "__EVENTARGUMENT", "", "custid", "C001")
            Dim search As Match = Regex.Match(WebUtility.HtmlDecode(form.Html), "DropDownInput\('addr','\.\./common/([^']*)','([^']*)'")
            Assert.Equal("&custid=C001", search.Groups(2).Value)
            Dim rows As New SitePage("/common/" & search.Groups(1).Value & "&q=" & search.Groups(2).Value, cookies)
            Assert.Equal("01" & vbTab & "Taipei" & vbLf, rows.Html)
        End Sub

        ' A program whose name holds an apostrophe opens from the portal's menu (005 getMenus) and from
        ' the user's shortcuts (favmenu): the name is escaped in the loadpg script of both.
        <Fact>
        Public Sub ProgramNameWithAnApostropheOpensFromTheMenus()
            Dim d As New Gen019.Designer
            Dim pgid As String = d.Run & "P01"
            d.NewProcess(d.Run, "Process " & d.Run)
            d.MenuCodes(d.Run, "01", "Setup")
            Dim model As SitePage = d.Open("/gen/gen01model.aspx?npg=newload")
            model.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "pgid", pgid, "name", "Tom's list", "pid", d.Run, "apmenucode", "01",
                           "porder", "1", "codept", "01", "codeap", "01", "isdisplay", "on", "tbnamem", "comp", "qrycheck", "on")
            Assert.Equal("儲存成功!", Gen019.Designer.Alert(model.Html))
            Assert.Contains("loadpg('../common/pghandle1.aspx','" & pgid & "','Tom\'s list'", WebUtility.HtmlDecode(d.Menu(d.Run)))

            Dim db As Belneren.Web.DataAccess.BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
            Try
                db.ExecuteSQL("insert into apfavorates (pgid, userid, isshortcut) values ('" & pgid & "', 'admin', '1')")
                Dim favourites As New SitePage("/common/favmenu.aspx", d.Cookies)
                Assert.Contains("','" & pgid & "','Tom\'s list')", WebUtility.HtmlDecode(favourites.Html))
            Finally
                db.ExecuteSQL("delete from apfavorates where pgid='" & pgid & "'")
                db.Dispose()
            End Try
        End Sub

    End Class
End Namespace
