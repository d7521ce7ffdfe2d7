Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021

Namespace Gen019
    ' Menu GEN 03 of the designer (019): system settings, backup, files and report publishing, on the
    ' running site behind the login.
    Public Class AdminTests

        ' SysSetting writes the site's web.config; the portal then reads the new HelpUrl. The test puts the
        ' old value back through the same page. Mono unloads the site as soon as web.config changes, even
        ' while the request that wrote it still runs: the answer to that postback may be lost (500, 502 or cut),
        ' so the save is seen in what the site reads afterwards.
        <Fact>
        Public Sub SettingChangedInSysSettingIsReadByTheSite()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim page As SitePage = DesignerSite.Program(cookies, "03", "SysSetting", "SysSetting.aspx")
            Dim old As String = DesignerSite.Value(page.Html, "HelpUrl")
            Try
                Save(page, old & "?saved")
                Assert.True(PortalReads(old & "?saved"))
            Finally
                Save(DesignerSite.Program(ProgramContainerTests.LoggedIn(), "03", "SysSetting", "SysSetting.aspx"), old)
            End Try
            Assert.True(PortalReads(old))
        End Sub

        ' The portal's page script gives HelpUrl; the site reads web.config again once it has restarted (a
        ' request that meets the restart may fail: it is asked again).
        Private Shared Function PortalReads(ByVal helpUrl As String) As Boolean
            For i As Integer = 1 To 30
                Try
                    If New SitePage("/EIPFREE/Default.aspx", ProgramContainerTests.LoggedIn()).Html.Contains("var HelpUrl = """ & helpUrl & """;") Then Return True
                Catch ex As WebException
                End Try
                Threading.Thread.Sleep(1000)
            Next
            Return False
        End Function

        ' Posts the settings as the page shows them, with HelpUrl changed, and presses the toolbar's save.
        Private Shared Sub Save(ByVal page As SitePage, ByVal helpUrl As String)
            Dim fields As New List(Of String)
            For Each name As String In New String() {"ConnectString", "DefaultDeskTop", "LongName", "ShortName", "EIP", "UserField", "CompField", "GroupField", "CookiesTimeOut"}
                fields.AddRange({name, DesignerSite.Value(page.Html, name)})
            Next
            For Each name As String In New String() {"DataBaseType", "UseLanguage"}
                fields.AddRange({name, Regex.Match(page.Html, "name=""" & name & """.*?selected=""selected"" value=""([^""]*)""", RegexOptions.Singleline).Groups(1).Value})
            Next
            If Regex.IsMatch(page.Html, "name=""SingleUserLogin""[^>]*checked") Then fields.AddRange({"SingleUserLogin", "on"})
            fields.AddRange({"HelpUrl", helpUrl, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Execute"})
            Try
                page.PostBack(fields.ToArray)
            Catch ex As WebException
            End Try
        End Sub

        ' 010102 dumps the database (pg_dump) into the backup path setting; backupfile lists the file.
        <Fact>
        Public Sub BackupFileIsWrittenAndListed()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim page As SitePage = DesignerSite.Program(cookies, "03", "gen010102", "010102.aspx")
            Assert.Equal("backup/belneren", DesignerSite.Value(page.Html, "backupPath"))
            page.PostBack("dbName", "belneren", "backupPath", "backup/belneren", "btnBackUp", "Backup")
            Assert.Equal("儲存成功!", DesignerSite.Text(page.Html, "msg"))
            Dim list As SitePage = DesignerSite.Program(cookies, "03", "backupfile", "backupfile.aspx")
            Assert.Contains("href=""../backup/belneren/belneren.bak""", list.Html)
            Assert.Contains(DateTime.Now.ToString("yyyy/MM/dd"), list.Html)
        End Sub

        ' The file manager: a file uploaded (FileUpload) into a folder of the site, listed there (FileList)
        ' and opened (fileOpen).
        <Fact>
        Public Sub FileIsUploadedListedAndOpened()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim manager As SitePage = DesignerSite.Program(cookies, "03", "FileManage", "FileManage.aspx")
            Assert.Contains("src=""FileTree.aspx""", manager.Html)
            Dim dir As String = SiteFolder(cookies) & "common/tmp"
            Dim name As String = "file-" & DateTime.Now.Ticks.ToString & ".txt"
            Upload(cookies, dir, name, "file manager text")
            Dim list As New SitePage("/gen/FileList.aspx?dir=" & Uri.EscapeDataString(dir), cookies)
            Assert.Contains(">" & name & "</a>", list.Html)
            Dim opened As New SitePage("/gen/fileOpen.aspx?filepath=" & Uri.EscapeDataString(dir & "/" & name), cookies)
            Assert.Contains("file manager text", opened.Html)
        End Sub

        ' The file manager keeps to the site's folder, the one its tree shows: a file of the folder is copied
        ' (paste) within it, while a folder of the machine outside it is not listed and a file there is not
        ' taken as the copy's source.
        <Fact>
        Public Sub FileListKeepsToTheSiteFolder()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim dir As String = SiteFolder(cookies) & "common/tmp"
            Dim name As String = "copied-" & DateTime.Now.Ticks.ToString & ".txt"
            Upload(cookies, dir, name, "copied text")
            Dim list As New SitePage("/gen/FileList.aspx?dir=" & Uri.EscapeDataString(dir), cookies)
            list.PostBack("control", "paste", "controlType", "file", "filename", "", "copefile", dir & "/" & name)
            Assert.Contains(">Copy " & name & "</a>", list.Html)

            Dim outside As String = IO.Path.GetTempFileName()
            Try
                Dim refused As WebException = Assert.Throws(Of WebException)(Function() New SitePage("/gen/FileList.aspx?dir=" & Uri.EscapeDataString(IO.Path.GetDirectoryName(outside)), cookies))
                Assert.Contains("Forbidden", New IO.StreamReader(refused.Response.GetResponseStream()).ReadToEnd())
                list = New SitePage("/gen/FileList.aspx?dir=" & Uri.EscapeDataString(dir), cookies)
                refused = Assert.Throws(Of WebException)(Function() list.PostBack("control", "paste", "controlType", "file", "filename", "", "copefile", outside))
                Assert.Contains("Forbidden", New IO.StreamReader(refused.Response.GetResponseStream()).ReadToEnd())
                Assert.DoesNotContain(">" & IO.Path.GetFileName(outside) & "</a>", New SitePage("/gen/FileList.aspx?dir=" & Uri.EscapeDataString(dir), cookies).Html)
            Finally
                IO.File.Delete(outside)
            End Try
        End Sub

        ' The site's folder, as the file manager's tree shows it.
        Private Shared Function SiteFolder(ByVal cookies As CookieContainer) As String
            Return DesignerSite.Text(New SitePage("/gen/FileTree.aspx", cookies).Html, "VirDirectory")
        End Function

        Private Shared Sub Upload(ByVal cookies As CookieContainer, ByVal dir As String, ByVal name As String, ByVal content As String)
            Dim path As String = "/gen/FileUpload.aspx?dir=" & Uri.EscapeDataString(dir)
            Dim html As String = DesignerSite.PostFiles(path, cookies, New SitePage(path, cookies).Html, {"btn", "Upload"}, "file1", name, Encoding.UTF8.GetBytes(content))
            Assert.Contains("window.returnValue='OK'", html)
        End Sub

        ' A report (.rdl) and its data source (.rds), put in a folder of the site with the file manager, are
        ' published (iRpsPublish) to the report server stand-in; the RS viewer of the program (GEN0204: the
        ' address /GENReport/GEN0204) then shows the report's rows for its parameter.
        <Fact>
        Public Sub ReportIsPublishedAndOpensInTheRsViewer()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim folder As String = SiteFolder(cookies) & "GENReport"
            Dim list As New SitePage("/gen/FileList.aspx", cookies)
            list.PostBack("dirpath", SiteFolder(cookies).TrimEnd("/"c), "control", "create", "controlType", "dir", "filename", "GENReport")
            Upload(cookies, folder, "BelnerenDS.rds", "<RptDataSource Name=""BelnerenDS""><ConnectionProperties><Extension>SQL</Extension></ConnectionProperties></RptDataSource>")
            Upload(cookies, folder, "GEN0204.rdl",
                   "<Report xmlns=""http://schemas.microsoft.com/sqlserver/reporting/2008/01/reportdefinition"">" &
                   "<DataSources><DataSource Name=""BelnerenDS""><DataSourceReference>BelnerenDS</DataSourceReference></DataSource></DataSources>" &
                   "<DataSets><DataSet Name=""Users""><Query><DataSourceName>BelnerenDS</DataSourceName>" &
                   "<CommandText>select userid, uname from apuser where userid like @userid order by userid</CommandText>" &
                   "<QueryParameters><QueryParameter Name=""@userid""><Value>=Parameters!userid.Value</Value></QueryParameter></QueryParameters></Query>" &
                   "<Fields><Field Name=""User""><DataField>userid</DataField></Field><Field Name=""Name""><DataField>uname</DataField></Field></Fields>" &
                   "</DataSet></DataSets></Report>")

            Dim publish As SitePage = DesignerSite.Program(cookies, "03", "iRpsPublish", "iRpsPublish.aspx")
            publish.PostBack("pid", "GENReport", "__EVENTTARGET", "pid")
            Dim boxes As New List(Of String)
            For Each m As Match In Regex.Matches(publish.Html, "name=""(IDataGrid1[^""]*rid)""")
                boxes.AddRange({m.Groups(1).Value, "on"})
            Next
            Assert.Equal(4, boxes.Count)
            publish.PostBack(boxes.Concat(New String() {"pid", "GENReport", "DeployBtn", "Publish"}).ToArray)
            Assert.Equal("deploy succeed", DesignerSite.Text(publish.Html, "Label1"))

            Dim viewer As New SitePage("/RsReport/rsReportViewer.aspx?gid=GEN0204&userid=adm%25", cookies)
            Dim report As String = Regex.Unescape(Regex.Match(viewer.Html, "openframe\.src='([^']*)'").Groups(1).Value)
            Assert.Contains("/GENReport/GEN0204&userid=adm%25", report)
            Assert.Contains("<tr><td>admin</td>", New SitePage(New Uri(report).PathAndQuery, cookies).Html)
            Assert.DoesNotContain("<td>admin</td>", New SitePage(New Uri(report.Replace("adm%25", "zz%25")).PathAndQuery, cookies).Html)
        End Sub

    End Class
End Namespace
