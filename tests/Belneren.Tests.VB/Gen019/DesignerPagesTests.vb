Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021

Namespace Gen019
    ''' <summary>
    ''' Designer pages (019 on the 021 toolbars) that stopped short, on the running site behind the login:
    ''' the report SQL probe, spec programs on virtual tables, the file tree, the auto-number list and form,
    ''' the field delete.
    ''' </summary>
    Public Class DesignerPagesTests

        ' A report group as shipped without a query (the POR report groups) gets the probe's own message.
        <Fact>
        Public Sub ReportProbeOfAGroupWithoutQuerySaysSo()
            Dim page As New SitePage("/gen/ReportExcute.aspx?currentgid=por0305&fid=report_qryfilter", ProgramContainerTests.LoggedIn())
            Assert.Contains("alert('Ex.\n1.未設定報表的查詢語句!\n2.資料尚未儲存，是否離開?');window.close();", page.Html)
        End Sub

        ' A program saved in SpecForm on a virtual table gets its grid and form groups, each with the
        ' table's key field (code) and not its other field (title).
        <Fact>
        Public Sub SpecProgramOnAVirtualTableGetsItsGroupsAndKeyFields()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim tbid As String = Regex.Match(SpecModeTests.MakeTable(cookies).Html, "tbid=(vt[0-9a-f]{5})").Groups(1).Value
            Dim pgid As String = "SP" & Guid.NewGuid().ToString("N").Substring(0, 5)
            Dim form As New SitePage("/gen/SpecForm.aspx?npg=newload", cookies)
            form.PostBack("pgid", pgid, "name", "spec program", "pid", "ACT", "codept", "01", "porder", "1", "tbnamem", tbid, "tbnames", "", "isdisplay", "0", "codeap", "01", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "save")
            Assert.Equal("儲存成功!;", DesignerSite.Alerts(form.Html))
            For Each gid As String In {pgid & "g", pgid & "f"}
                Dim pick As String = New SitePage("/gen/SpecSelectFields.aspx?gid=" & gid, cookies).Html
                Assert.Contains("<option value=""code"">Code(code)</option>", pick)
                Assert.Contains("<option value=""title"">Title</option>", pick)
            Next
        End Sub

        ' The file manager's tree (from the GEN menu) lists the site's folders, and a folder opened
        ' through its page method lists its own (common: tmp).
        <Fact>
        Public Sub FileTreeListsTheFolders()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Assert.Contains("src=""FileTree.aspx""", DesignerSite.Program(cookies, "03", "FileManage", "FileManage.aspx").Html)
            Dim tree As String = New SitePage("/gen/FileTree.aspx", cookies).Html
            Dim site As String = DesignerSite.Text(tree, "VirDirectory")
            Assert.Contains("href='FileList.aspx?dir=" & site & "common' target='formframe' style='color:black'>common</a>", tree)
            Dim folders As String = ProgramContainerTests.PageMethod("/gen/FileTree.aspx/getServerResponse", "{""requestValue"":""" & site & "common""}", cookies)
            Assert.Contains("""sPath"":""" & site & "common/tmp"",""DirName"":""tmp""", folders)
        End Sub

        ' Auto numbers (bas010109, from the GEN menu): two series saved in the form are listed in the
        ' list for their hid range, one is deleted from the list (checked, confirmed), the other from
        ' its form, ten times (saved again in between): the form's hidden confirm button, which its delete
        ' button clicks, is enabled for a program without a list switch; each delete answers one page, the blank form.
        ' After the site had answered an error (a browser's /favicon.ico: 404), Mono often did not raise
        ' the transfer's abort again once caught: the old form followed, 'Thread was being aborted.'
        <Fact>
        Public Sub AutoNumberSeriesAreListedFilteredAndDeleted()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim list As SitePage = DesignerSite.Program(cookies, "02", "bas010109", "bas010109g.aspx")
            Dim hid As String = "an" & DateTime.Now.Ticks.ToString
            For Each n As String In {"1", "2"}
                Dim form As New SitePage("/gen/bas010109f.aspx?npg=newload", cookies)
                form.PostBack("hid", hid & n, "name", "series " & n, "maxid", "0", "idlength", "4", "btnhandle1$buttonclick", "upd")
                Assert.Equal("", DesignerSite.Alerts(form.Html))
            Next
            list.PostBack("beghid", hid & "1", "endhid", hid & "2", "btnhandle1$buttonclick", "qry")
            Assert.Equal({hid & "1", hid & "2"}, Listed(list.Html))
            list.PostBack("beghid", hid & "2", "endhid", "", "btnhandle1$buttonclick", "qry")
            Assert.Equal({hid & "2"}, Listed(list.Html))
            list.PostBack("delRecord", hid & "2", "btnhandle1$buttonclick", "yes")
            Assert.Empty(Listed(list.Html))
            For i As Integer = 1 To 10
                If i > 1 Then Call New SitePage("/gen/bas010109f.aspx?npg=newload", cookies).PostBack("hid", hid & "1", "name", "series 1", "maxid", "0", "idlength", "4", "btnhandle1$buttonclick", "upd")
                Dim series1 As New SitePage("/gen/bas010109f.aspx?hid=" & hid & "1", cookies)
                Assert.Equal("series 1", DesignerSite.Value(series1.Html, "name"))
                Assert.DoesNotMatch("name=""btnhandle1\$btnyes""[^>]*disabled", series1.Html)
                Assert.Throws(Of WebException)(Function() New SitePage("/favicon.ico", cookies))
                series1.PostBack("btnhandle1$buttonclick", "yes")
                Assert.Equal("", DesignerSite.Alerts(series1.Html))
                Assert.Single(Regex.Matches(series1.Html, "<html"))
                Assert.DoesNotContain("Thread was being aborted", series1.Html)
                Assert.Equal("", DesignerSite.Value(series1.Html, "hid"))
            Next
            list.PostBack("beghid", hid & "1", "endhid", hid & "2", "btnhandle1$buttonclick", "qry")
            Assert.Empty(Listed(list.Html))
        End Sub

        Private Shared Function Listed(ByVal html As String) As String()
            Return (From m As Match In Regex.Matches(html, "name=""delRecord"" value=""([^""]*)""") Select m.Groups(1).Value).ToArray
        End Function

        ' A field deleted from its page (gen01fieldf's toolbar) is gone, and the page opens again as a
        ' new field of the same group, without the transfer's thread abort as an alert.
        <Fact>
        Public Sub FieldDeleteAnswersWithTheNewFieldPage()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim field As New SitePage("/gen/gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=code", cookies)
            Dim page As New SitePage("/gen/gen01fieldf.aspx?npg=newload", cookies)
            page.PostBack("fid", "gone", "fname", "Gone", "porder", "9", "IsDisplay", "on", "IsDisplayTitle", "on", "AllowNull", "on", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
            Assert.Equal("儲存成功!;", DesignerSite.Alerts(page.Html))
            Dim added As New SitePage("/gen/gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=gone", cookies)
            Assert.Equal("Gone", DesignerSite.Value(added.Html, "fname"))
            added.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Del")
            Assert.Equal("", DesignerSite.Alerts(added.Html))
            Assert.Equal("", DesignerSite.Value(added.Html, "fid"))
            Assert.DoesNotContain("<td>gone</td>", New SitePage("/gen/SelectChangeByFields.aspx?changeByStr=&gid=SAMPLEf&fieldtype=f", cookies).Html)
        End Sub

    End Class
End Namespace
