Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace Gen019
    ''' <summary>
    ''' Spec mode (019 SpecFrame: SpecGrid, SpecProcess, SpecForm; SpecTable/SpecTablef through
    ''' SpecHandle; SpecSelectFields): processes, virtual tables (xmldata aptable, aptablefields) and
    ''' programs whose fields come from a virtual table, on the running site behind the login.
    ''' </summary>
    Public Class SpecModeTests

        ''' <summary>
        ''' GUID "N" format is 32 lowercase hex digits, so the id is the prefix plus 5 of them, e.g.
        ''' vt plus 3fa9c gives vt3fa9c, matching the tests' vt[0-9a-f]{5}.
        ''' </summary>
        Private Shared Function NewId(ByVal prefix As String) As String
            Return prefix & Guid.NewGuid().ToString("N").Substring(0, 5)
        End Function

        Private Shared Function Alert(ByVal html As String) As String
            ' Only the first alert('…') is read, and an empty string comes back when there is
            ' none.
            Return Regex.Match(html, "alert\('([^']*)'\)").Groups(1).Value
        End Function

        ' A virtual table with the fields code (its key) and title, made on the page SpecHandle frames:
        ' the head in Panel1, the lines as the edit grid's script posts them.
        Friend Shared Function MakeTable(ByVal cookies As CookieContainer) As SitePage
            Dim tbid As String = NewId("vt")
            Dim handle As New SitePage("/gen/SpecHandle.aspx?mode=table&tbid=" & tbid, cookies)
            ' The iframe's src is HTML-decoded because the attribute writes & as &amp;, and the
            ' decoded value is then opened as a page under /gen/.
            Dim src As String = WebUtility.HtmlDecode(Regex.Match(handle.Html, "<iframe[^>]*src=""([^""]*)""").Groups(1).Value)
            Assert.Equal("SpecTablef.aspx?mode=table&tbid=" & tbid, src)
            Dim form As New SitePage("/gen/" & src, cookies)
            ' Two lines are added: code, varchar 10, marked as the key with fkeys 1, and title,
            ' varchar 40, not a key.
            Dim lines As String = "[{""RowState"":""RowState.Add"",""Values"":{""fid"":""code"",""fname"":""Code"",""ftype"":""varchar"",""flength"":""10"",""fkeys"":""1"",""fmemo"":""""}}," &
                                  "{""RowState"":""RowState.Add"",""Values"":{""fid"":""title"",""fname"":""Title"",""ftype"":""varchar"",""flength"":""40"",""fkeys"":""0"",""fmemo"":""""}}]"
            form.PostBack("tbid", tbid, "name", "virtual " & tbid, "pid", "ACT", "memo", "", "GridView1_Data", lines, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "save")
            Assert.Equal("儲存成功!", Alert(form.Html))
            ' The form is opened again after the save, so callers see the table as stored.
            Return New SitePage("/gen/" & src, cookies)
        End Function

        <Fact>
        Public Sub SpecProcessIsSavedAndTheSpecTreeShowsIt()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            ' The GUID part is lowercase hex, so ToUpper makes the whole process id uppercase.
            Dim pid As String = NewId("S").ToUpper
            Dim form As New SitePage("/gen/SpecProcess.aspx?npg=newload", cookies)
            form.PostBack("pid", pid, "name", "spec " & pid, "porder", "9", "memo", "", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "save")
            Assert.Equal("儲存成功!", Alert(form.Html))
            ' After the save the page points back to SpecGrid, which must then list the new
            ' process in spec mode.
            Assert.Contains("SpecGrid.aspx?npg=newload", form.Html)
            Assert.Contains("gen01Process.aspx?pid=" & pid & "&mode=spec", New SitePage("/gen/SpecGrid.aspx", cookies).Html)
        End Sub

        <Fact>
        Public Sub VirtualTableWithTwoFieldsIsSavedAndListed()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim table As SitePage = MakeTable(cookies)
            ' The grid's fid cells must be exactly code and then title, in the order they were
            ' posted.
            Assert.Equal(New String() {"code", "title"}, (From m As Match In Regex.Matches(table.Html, "ColumnName=""fid"" iValue=""([^""]*)""") Select m.Groups(1).Value).ToArray)
            Assert.Contains("virtual vt", table.Html)
            Dim list As New SitePage("/gen/SpecTable.aspx", cookies)
            list.PostBack("pid", "ACT", "tbid", "", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "query")
            ' The link is matched in raw HTML, so its & appears as &amp;.
            Assert.Matches("SpecHandle.aspx\?mode=table&amp;tbid=vt[0-9a-f]{5}", list.Html)
        End Sub

        <Fact>
        Public Sub SpecProgramPicksTheFieldsOfItsVirtualTable()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            ' The table id is read from the reloaded table page rather than kept from MakeTable,
            ' which returns only the page.
            Dim tbid As String = Regex.Match(MakeTable(cookies).Html, "tbid=(vt[0-9a-f]{5})").Groups(1).Value
            Dim pgid As String = NewId("SP")
            Dim form As New SitePage("/gen/SpecForm.aspx?npg=newload", cookies)
            ' The virtual table is posted as tbnamem, and tbnames is left empty, so the program
            ' has one table.
            form.PostBack("pgid", pgid, "name", "spec program", "pid", "ACT", "codept", "01", "porder", "1", "tbnamem", tbid, "tbnames", "", "isdisplay", "0", "codeap", "01", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "save")

            Dim handle As New SitePage("/gen/SpecHandle.aspx?gid=" & pgid & "g", cookies)
            Assert.Contains("src=""SpecSelectFields.aspx?gid=" & pgid & "g""", handle.Html)
            Dim pick As New SitePage("/gen/SpecSelectFields.aspx?gid=" & pgid & "g", cookies)
            ' code, the table's key, is the group's field from the save on
            Assert.Contains("<option value=""code"">Code(code)</option>", pick.Html)
            Assert.Contains("<option value=""title"">Title</option>", pick.Html)
            ' Saving the picks of both code and title closes the window; afterwards title is also
            ' listed with "(title)", as code already was.
            pick.PostBack("selectedValue", "code,title", "DeletedID", "", "SaveBtn", "存檔")
            Assert.Contains("window.close();", pick.Html)
            Assert.Contains("<option value=""code"">Code(code)</option>", pick.Html)
            Assert.Contains("<option value=""title"">Title(title)</option>", pick.Html)
        End Sub

    End Class
End Namespace
