Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021

Namespace Gen019
    ' Menu GEN 02 of the designer (019): listings, documents, help texts, settings export/import,
    ' languages and the table dictionary, on the running site behind the login.
    Public Class ListingTests

        ' ApList (GEN010201): the programs of a process to an Excel file (ExportData, common/tmp).
        <Fact>
        Public Sub ProgramListExportsTheProgramsOfAProcessToExcel()
            ' Every test logs in anew and passes the same cookie container to every later request,
            ' so all the designer pages it opens share one logged-in session.
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim page As SitePage = DesignerSite.Program(cookies, "02", "GEN010201", "ApList.aspx")
            ' Only process ACT is chosen, so its programs are exported; the check below that
            ' pop010101 is absent shows that the list is limited to that process.
            page.PostBack("pid", "ACT", "BtnExcute", "Excel")
            ' DesignerSite.Exported gets the page's HTML and the same cookies, so the exported
            ' file is fetched within the session that made it.
            Dim xls As String = DesignerSite.Exported(page.Html, cookies)
            Assert.Contains("ACT010101", xls)
            Assert.Contains("ACT010102", xls)
            Assert.DoesNotContain("pop010101", xls)
        End Sub

        ' The help texts of two programs (GEN0201f, apmodel.playmemo) in their spec document (GEN0202).
        <Fact>
        Public Sub SpecDocumentShowsTheTextsOfTwoPrograms()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            ' The tick count makes each run's texts unique, so the document can't pass on texts
            ' saved by an earlier run.
            Dim stamp As String = DateTime.Now.Ticks.ToString
            For Each pgid As String In New String() {"ACT010101", "ACT010102"}
                Dim form As New SitePage("/gen/GEN0201f.aspx?pgid=" & pgid, cookies)
                form.PostBack("playmemo", "spec-" & pgid & "-" & stamp, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
                ' Assert.Equal compares the whole string, trailing semicolon included, so any
                ' second alert on the page would fail the test.
                Assert.Equal("儲存成功!;", DesignerSite.Alerts(form.Html))
            Next
            Dim spec As SitePage = DesignerSite.Program(cookies, "02", "GEN0202", "GEN0202.aspx")
            ' Choosing the process posts pid as the event target, so the page reloads its program
            ' list for ACT before the next post picks programs from it.
            spec.PostBack("pid", "ACT", "__EVENTTARGET", "pid")
            ' Both programs go in one comma-separated pgid value, so a single document holds the
            ' texts of both.
            spec.PostBack("pgid", "ACT010101,ACT010102", "ExportBtn", "Export")
            Dim xls As String = DesignerSite.Exported(spec.Html, cookies)
            Assert.Contains("spec-ACT010101-" & stamp, xls)
            Assert.Contains("spec-ACT010102-" & stamp, xls)
        End Sub

        ' A help text with an image (GEN0201bf: the image to help/images/<pid>/, the text to aphelp) in the
        ' help document of two programs (GEN0203), the image served from there.
        <Fact>
        Public Sub HelpTextWithImageIsSavedAndShownInTheHelpDocument()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim stamp As String = DateTime.Now.Ticks.ToString
            ' The uploaded bytes are kept so that the image the site later serves can be compared
            ' with them byte for byte.
            Dim png() As Byte = Convert.FromBase64String("iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mP8z8BQDwAEhQGAhKmMIQAAAABJRU5ErkJggg==")
            For Each pgid As String In New String() {"ACT010101", "ACT010102"}
                ' npg=newload opens an empty help entry, and the same path is used again for the
                ' multipart upload post.
                Dim path As String = "/gen/GEN0201bf.aspx?npg=newload&pgid2=" & pgid
                Dim form As New SitePage(path, cookies)
                Dim fields() As String = {"porder", "1", "codetype", "01", "memo", "help-" & pgid & "-" & stamp}
                ' The upload posts the fields together with UploadBtn and the file under
                ' FileUpload; the returned HTML replaces form.Html, so the following save carries
                ' the page's state after the upload.
                form.Html = DesignerSite.PostFiles(path, cookies, form.Html, fields.Concat(New String() {"UploadBtn", "Upload"}).ToArray, "FileUpload", "shot.png", png)
                ' The stored image name begins with the program id and an underscore, e.g.
                ' ACT010101_…; the regex below depends on that prefix.
                Assert.StartsWith(pgid & "_", DesignerSite.Value(form.Html, "imagepath"))
                ' The same fields are posted again with the New command, so porder, codetype and
                ' memo are saved with the image path that the upload set.
                form.PostBack(fields.Concat(New String() {"__EVENTTARGET", "btn", "__EVENTARGUMENT", "New"}).ToArray)
                Assert.Equal("儲存成功!;", DesignerSite.Alerts(form.Html))
            Next
            Dim doc As SitePage = DesignerSite.Program(cookies, "02", "GEN0203", "GEN0203.aspx")
            doc.PostBack("pid", "ACT", "__EVENTTARGET", "pid")
            ' Print, unlike Export on the spec document, renders the help document into the page
            ' itself, so its HTML is searched directly.
            doc.PostBack("pgid", "ACT010101,ACT010102", "ExportBtn", "Print")
            Assert.Contains("help-ACT010101-" & stamp, doc.Html)
            Assert.Contains("help-ACT010102-" & stamp, doc.Html)
            ' The image must come right after the second program's text; group 1 leaves out the
            ' leading "..", so it is a path from the site's root that can be appended to
            ' SitePage.Site.
            Dim image As Match = Regex.Match(doc.Html, "help-ACT010102-" & stamp & "<br /><img src=""\.\.(/help/images/ACT/ACT010102_[^""]*)""")
            ' The page's HTML is the failure message, so a missing image shows what was rendered
            ' instead.
            Assert.True(image.Success, doc.Html)
            Using client As New WebClient
                ' The image is fetched with a plain WebClient that does not send the session's
                ' cookies.
                Assert.Equal(png, client.DownloadData(SitePage.Site & image.Groups(1).Value))
            End Using
        End Sub

        ' A program's settings exported (gen010104) and imported (gen010105: the file into importxml), and the
        ' program copied under a new id, which then opens in its container.
        <Fact>
        Public Sub SettingsAreExportedImportedAndCopiedUnderANewId()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim export As SitePage = DesignerSite.Program(cookies, "02", "gen010104", "gen010104.aspx")
            export.PostBack("pid", "POP", "__EVENTTARGET", "pid")
            ' The Code field is set to settings, and only program SAMPLE of process POP is
            ' exported.
            export.PostBack("Code", "settings", "pgid", "SAMPLE", "exportprog", "Export")
            Dim xml As String = DesignerSite.Exported(export.Html, cookies)
            ' The export includes the program's form group, SAMPLEf.
            Assert.Contains("<gid>SAMPLEf</gid>", xml)

            Dim path As String = "/gen/gen010105.aspx"
            Dim import As SitePage = DesignerSite.Program(cookies, "02", "gen010105", "gen010105.aspx")
            ' The exported XML goes back as a UTF-8 file under ImportFile, so the import reads
            ' exactly what the export wrote.
            import.Html = DesignerSite.PostFiles(path, cookies, import.Html, {"Code", "settings", "btnImport", "Import"}, "ImportFile", "export.xml", Encoding.UTF8.GetBytes(xml))
            Assert.Equal("匯入完成!", DesignerSite.Text(import.Html, "msg"))

            ' Ticks mod 100000000 keeps the last eight digits, e.g. ticks ending in 12345678 give
            ' CP12345678; leading zeros are dropped, so the id may be shorter.
            Dim newid As String = "CP" & (DateTime.Now.Ticks Mod 100000000).ToString
            ' Choosing the process again reloads the page's program list before the copy post
            ' names SAMPLE as the old id.
            import.PostBack("pid", "POP", "__EVENTTARGET", "pid")
            import.PostBack("pid", "POP", "OldProgId", "SAMPLE", "NewProgId", newid, "ProgName", "program copy", "CopyBtn", "Copy")
            Assert.Equal("[" & newid & "] 複製完成!", DesignerSite.Text(import.Html, "msg2"))
            ' The copy's container links to the new id's form group, newid plus f, so the copy
            ' brought its groups with it.
            Dim container As New SitePage("/common/pghandle1.aspx?pgid=" & newid, cookies)
            Assert.Contains("headform.aspx?gid=" & newid & "f", container.Html)
        End Sub

        ' Settings of two programs of two processes (ACT, POP), exported together with no process chosen,
        ' carry the menus of both processes.
        <Fact>
        Public Sub SettingsOfTwoProcessesCarryTheMenusOfBoth()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim export As SitePage = DesignerSite.Program(cookies, "02", "gen010104", "gen010104.aspx")
            ' No pid is posted, so pgid can mix ACT010101 from ACT with SAMPLE from POP.
            export.PostBack("Code", "settings", "pgid", "ACT010101,SAMPLE", "exportprog", "Export")
            Dim xml As String = DesignerSite.Exported(export.Html, cookies)
            ' One apmenu entry is expected for each process: POP here and ACT on the next line.
            Assert.Matches("<apmenu>\s*<pid>POP</pid>", xml)
            Assert.Matches("<apmenu>\s*<pid>ACT</pid>", xml)
        End Sub

        ' The copy's required new id, left empty, gives the page's own message and copies nothing.
        <Fact>
        Public Sub CopyWithAnEmptyNewIdShowsThePagesMessage()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim page As SitePage = DesignerSite.Program(cookies, "02", "gen010105", "gen010105.aspx")
            page.PostBack("pid", "POP", "__EVENTTARGET", "pid")
            page.PostBack("pid", "POP", "OldProgId", "SAMPLE", "NewProgId", "", "CopyBtn", "Copy")
            ' The message appears in msg2, the copy section's label, and not as an alert.
            Assert.Equal("New FileName Can't Be Empty!", DesignerSite.Text(page.Html, "msg2"))
        End Sub

        ' GEN0208: the keys of a program generated into aplanguageb, one edited in the grid and saved.
        <Fact>
        Public Sub LanguageKeyIsGeneratedAndEdited()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim page As SitePage = DesignerSite.Program(cookies, "02", "GEN0208", "GEN0208.aspx")
            page.PostBack("Pid1", "GEN", "__EVENTTARGET", "Pid1")
            ' Generation creates the GEN0204 keys in aplanguageb under the process chosen in the
            ' previous post.
            page.PostBack("Pid1", "GEN", "pgid", "GEN0204", "generateBtn", "Generate")
            ' The same query fields are sent with every later post, so the grid keeps the
            ' PG_GEN_GEN0204 filter in zh-tw; LikeValue is empty, so values are not filtered.
            Dim query() As String = {"pid", "GEN", "LikeKey", "PG_GEN_GEN0204", "SelectType", "zh-tw", "LikeValue", ""}
            page.PostBack(query.Concat(New String() {"QueryBtn", "Query"}).ToArray)
            Assert.Matches("ColumnName=""zh-tw"" iValue=""Table list""", page.Html)

            Dim text As String = "表" & DateTime.Now.Ticks.ToString
            ' The row is posted the way the edit grid's script posts it: RowState.Edit with every
            ' column, where only zh-tw differs from what was read.
            Dim rows As String = "[{""RowState"":""RowState.Edit"",""Values"":{""pid"":""GEN"",""lgkey"":""PG_GEN_GEN0204"",""en-us"":""Table list"",""zh-cn"":""Table list"",""zh-tw"":""" & text & """}}]"
            page.PostBack(query.Concat(New String() {"GridView1_Data", rows, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Execute"}).ToArray)
            ' Querying again after Execute reads the row back from storage instead of from the
            ' posted grid.
            page.PostBack(query.Concat(New String() {"QueryBtn", "Query"}).ToArray)
            Assert.Contains("ColumnName=""zh-tw"" iValue=""" & text & """", page.Html)
        End Sub

        ' bas010197g imports the database's tables into aptbl; bas010197f saves a column's caption with
        ' COMMENT ON COLUMN and reads it back (fn_apcol).
        <Fact>
        Public Sub ColumnCaptionIsSavedAndReadBackFromPostgreSql()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim list As SitePage = DesignerSite.Program(cookies, "02", "bas010197", "bas010197g.aspx")
            ' Import loads the database's tables into aptbl; the Query post that follows lists
            ' aptbl with a link to its form.
            list.PostBack("pid", "", "Tbid", "aptbl", "ImportBtn", "Import")
            list.PostBack("pid", "", "Tbid", "aptbl", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Query")
            Assert.Contains("bas010197f.aspx?tbid=aptbl", list.Html)

            Dim form As New SitePage("/gen/bas010197f.aspx?tbid=aptbl", cookies)
            Dim caption As String = "caption " & DateTime.Now.Ticks.ToString
            ' The caption box is the input in the row whose first cell is tbname; its name only
            ' ends in fname, so the full name is read from the page.
            Dim box As Match = Regex.Match(form.Html, "<td>tbname</td><td><input[^>]*name=""([^""]*fname)""")
            Assert.True(box.Success, form.Html)
            form.PostBack(box.Groups(1).Value, caption, "tbid", "aptbl", "tbname", "aptbl", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
            Assert.Equal("儲存成功!;", DesignerSite.Alerts(form.Html))
            ' A fresh GET shows the caption as read back from the database, not as it was echoed
            ' by the save postback.
            form = New SitePage("/gen/bas010197f.aspx?tbid=aptbl", cookies)
            Assert.Equal(caption, DesignerSite.Value(form.Html, box.Groups(1).Value))
        End Sub

    End Class
End Namespace
