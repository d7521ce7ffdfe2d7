Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021.ProgramContainerTests

Namespace Gen019
    ''' <summary>
    ''' The designer's field pages and their dialogs (/gen/) on the running site, behind the login, at the
    ''' addresses the tree (gen01g) and the group pages open them with. They change the metadata of the
    ''' program SAMPLE (pages made from it by 021's headform/headgrid) and of ACT010101, and put it back:
    ''' a field of SAMPLEf that a test adds (AddedField) is deleted again; a changed field gets its values
    ''' back (an empty autopb/isdisplaytitle means "on", so these go back checked).
    ''' </summary>
    Public Class DesignerFieldTests

        Private Const FormField As String = "/gen/gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid="
        Private Const Saved As String = "alert('儲存成功!')"

        Private Shared Function Click(ByVal page As SitePage, ByVal tag As String, ByVal ParamArray changes() As String) As String
            Return Submit(page, changes.Concat({"__EVENTTARGET", "btn", "__EVENTARGUMENT", tag}).ToArray())
        End Function

        ''' <summary>
        ''' A new field extra of SAMPLEf through the field page opened as new (npg=newload, after a field of
        ''' the group set the selection), deleted from its toolbar at the end.
        ''' </summary>
        Private Class AddedField
            Implements IDisposable
            Private ReadOnly _cookies As CookieContainer
            Friend Sub New(ByVal cookies As CookieContainer, ByVal ParamArray settings() As String)
                _cookies = cookies
                Dim opened As New SitePage(FormField & "code", cookies)
                Dim page As New SitePage("/gen/gen01fieldf.aspx?npg=newload", cookies)
                Assert.Equal("SAMPLEf", Regex.Match(page.Html, "<select name=""gid""[^>]*>.*?<option selected=""selected"" value=""([^""]*)""", RegexOptions.Singleline).Groups(1).Value)
                Click(page, "Save", {"fid", "extra", "fname", "Extra", "porder", "9", "IsDisplay", "on", "IsDisplayTitle", "on", "AllowNull", "on"}.Concat(settings).ToArray())
                Assert.Contains(Saved, page.Html)
            End Sub
            Friend Function Page() As SitePage
                Return New SitePage(FormField & "extra", _cookies)
            End Function
            Public Sub Dispose() Implements IDisposable.Dispose
                Click(Page(), "Del")
                Assert.DoesNotContain("<td>extra</td>", New SitePage("/gen/SelectChangeByFields.aspx?changeByStr=&gid=SAMPLEf&fieldtype=f", _cookies).Html)
            End Sub
        End Class

        ' gen01modelg / gen01Handle open gen01SelectFields with the group: the columns of its table come
        ' from PostgreSQL (fn_apcol over information_schema); the picked ones become its fields.
        <Fact>
        Public Sub FieldsOfAFormGroupArePickedFromTheTableColumnsAndSaved()
            Dim cookies As CookieContainer = LoggedIn()
            Dim pick As New SitePage("/gen/gen01SelectFields.aspx?gid=ACT010101f", cookies)
            Assert.Equal("actgroup", Value(pick.Html, "tbname"))
            Assert.Equal("groupid;name;cdit;", Options(pick.Html, "fid"))
            Assert.Equal("", Options(pick.Html, "fid2"))
            Try
                pick.PostBack("selectedValue", "groupid,name", "SaveBtn", "存檔")
                Assert.Contains("CloseAndReturnValue('actgroup')", pick.Html)
                pick = New SitePage("/gen/gen01SelectFields.aspx?gid=ACT010101f", cookies)
                Assert.Equal("cdit;", Options(pick.Html, "fid"))
                Assert.Equal("groupid;name;", Options(pick.Html, "fid2"))
                Dim field As New SitePage("/gen/gen01fieldf.aspx?pid=ACT&pgid=ACT010101&gid=ACT010101f&fid=name", cookies)
                Assert.Equal("name", Value(field.Html, "fname"))
            Finally
                pick.PostBack("selectedValue", "", "SaveBtn", "存檔")
            End Try
            Assert.Equal("", Options(New SitePage("/gen/gen01SelectFields.aspx?gid=ACT010101f", cookies).Html, "fid2"))
        End Sub

        ' A form field's title, width (its data style) and required flag, seen in SAMPLE's container.
        <Fact>
        Public Sub FormFieldSettingsShowInTheProgram()
            Dim cookies As CookieContainer = LoggedIn()
            Dim field As New SitePage(FormField & "name", cookies)
            Dim title As String = Value(field.Html, "fname")
            Try
                Click(field, "Save", "fname", "Name Extra", "dataStyles", "width:222px;", "AllowNull", Nothing, "IsDisplayTitle", "on")
                Assert.Contains(Saved, field.Html)
                Dim container As New SitePage("/common/pghandle1.aspx?pgid=SAMPLE", cookies)
                Dim src As String = Regex.Match(container.Html, "<iframe name=""headform"" id=""headform"" src=""([^""]*)""").Groups(1).Value
                Dim form As New SitePage("/common/" & WebUtility.HtmlDecode(src), cookies)
                Assert.Contains(">Name Extra</td>", form.Html)
                Assert.Matches("name=""name"" id=""name"" style=""[^""]*width:222px;", form.Html)
                Assert.Contains("AddSubmit(document.getElementById(""name""),""Name Extra"")", form.Html)
            Finally
                Click(New SitePage(FormField & "name", cookies), "Save", "fname", title, "dataStyles", "", "AllowNull", "on", "IsDisplayTitle", "on", "autopb", "on")
            End Try
            Assert.DoesNotContain("Name Extra", New SitePage("/common/headform.aspx?gid=SAMPLEf", cookies).Html)
        End Sub

        ' A grid field's title, width and required flag: the query input of SAMPLE's grid and its column.
        <Fact>
        Public Sub GridFieldSettingsShowInTheProgram()
            Dim cookies As CookieContainer = LoggedIn()
            Const Url As String = "/gen/gen01fieldg.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEg&fid=name"
            Dim field As New SitePage(Url, cookies)
            Dim title As String = Value(field.Html, "fname")
            Dim row As New SitePage("/common/headform.aspx?gid=SAMPLEf&npg=newload", cookies)
            row.PostBack("code", "EXTRA", "name", "extra row", "qty", "1", "btnupdate", "save")
            Try
                Click(field, "Save", "fname", "Name Extra grid", "dataStyles", "width:123px;", "AllowNull", Nothing)
                Assert.Contains(Saved, field.Html)
                Dim grid As New SitePage("/common/headgrid.aspx?gid=SAMPLEg", cookies)
                grid.PostBack("code", "EXTRA", "name", "", "btnquery", "query")
                Assert.Contains("AllowEmpty=""0"" TitleName=""Name Extra grid""", grid.Html)
                Assert.Contains("DataTextField=""name"">Name Extra grid</td>", grid.Html)
                Assert.Contains("<td align=""left"" style=""width:123px;"">extra row</td>", grid.Html)
            Finally
                Click(New SitePage(Url, cookies), "Save", "fname", title, "dataStyles", "", "AllowNull", "on", "isdisplayqr", "on", "autopb", "on")
                row = New SitePage("/common/headform.aspx?gid=SAMPLEf&code='EXTRA'", cookies)
                row.PostBack("code", "EXTRA", "name", "extra row", "qty", "1", "btndelete", "delete")
            End Try
        End Sub

        ' Another process picked in a field page: its programs are offered and the group list no
        ' longer holds the groups of the program before.
        <Theory>
        <InlineData("gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name")>
        <InlineData("gen01fieldg.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEg&fid=name")>
        <InlineData("gen09fieldg.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name")>
        <InlineData("gen09fieldgf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name")>
        Public Sub AnotherProcessEmptiesTheGroupList(ByVal url As String)
            Dim page As New SitePage("/gen/" & url, LoggedIn())
            Assert.Contains("SAMPLEf;", Options(page.Html, "gid"))
            page.PostBack("pid", "ACT", "__EVENTTARGET", "pid")
            Assert.Contains("ACT010101;", Options(page.Html, "pgid"))
            Assert.Equal("", Options(page.Html, "gid").Replace(";", ""))
        End Sub

        ' The "..." of a field's title opens setALLHandle?pt=lan1, which frames setLanguage: the texts of
        ' the key in each language (aplanguageb) are stored and the key goes to the field (titlekey1).
        <Fact>
        Public Sub LanguageTitleIsSetThroughSetLanguage()
            Dim cookies As CookieContainer = LoggedIn()
            Using added As New AddedField(cookies)
                Dim frame As New SitePage("/gen/setALLHandle.aspx?pt=lan1&tbname=apfield&gid=SAMPLEf&fid=extra&titlekey=&ctlid=ishow", cookies)
                Dim src As String = WebUtility.HtmlDecode(Regex.Match(frame.Html, "<iframe src=""\.\./gen/([^""]*)""").Groups(1).Value)
                Assert.StartsWith("setLanguage.aspx?pt=lan1&", src)
                Dim lang As New SitePage("/gen/" & src, cookies)
                Assert.Equal("FD1_SAMPLEf_extra", Value(lang.Html, "lgkey"))
                Dim rows As MatchCollection = Regex.Matches(lang.Html, "<td>([a-z]{2}-[a-z]{2})</td><td>[^<]*</td><td><input[^>]*name=""([^""]*lgvalue)""")
                Assert.Equal(3, rows.Count)
                Dim post As New List(Of String)
                For Each r As Match In rows
                    post.AddRange({r.Groups(2).Value, "Extra " & r.Groups(1).Value})
                Next
                post.AddRange({"btnSave", "x"})
                Submit(lang, post.ToArray())
                Assert.Contains("imd.returnValue('FD1_SAMPLEf_extra')", lang.Html)
                Assert.Equal("FD1_SAMPLEf_extra", Value(added.Page().Html, "titlekey1"))
                Dim again As New SitePage("/gen/setLanguage.aspx?pt=lan1&tbname=apfield&gid=SAMPLEf&fid=extra&titlekey=FD1_SAMPLEf_extra", cookies)
                For Each r As Match In rows
                    Assert.Contains("value=""Extra " & r.Groups(1).Value & """ name=""" & r.Groups(2).Value & """", again.Html)
                Next
            End Using
        End Sub

        ' A drill-down link from SetNextLevelLinkSta (the "..." of a statistics field, gen02field) and a
        ' change-by list from SelectChangeByFields are stored with the field; ChangeByList shows it.
        <Fact>
        Public Sub NextLevelLinkAndChangeByListAreSetAndStored()
            Dim cookies As CookieContainer = LoggedIn()
            Using added As New AddedField(cookies)
                Dim sta As New SitePage("/gen/SetNextLevelLinkSta.aspx?gid=ACT010301", cookies)
                Submit(sta, "BtnOK", "OK")
                Dim link As String = Regex.Match(sta.Html, "LinkStr='([^']+)'").Groups(1).Value
                Assert.Equal("../ACT/ACT010301.aspx?gid=ACT010301&", link)
                Assert.Contains("window.opener.document.getElementById('NextLevelLink').value=LinkStr;", sta.Html)
                Dim stat As New SitePage("/gen/gen02field.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=extra", cookies)
                Click(stat, "Save", "NextLevelLink", link, "NextLevelLink2", link)
                Assert.Contains(Saved, stat.Html)
                Assert.Equal(link, Value(New SitePage("/gen/gen02field.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=extra", cookies).Html, "NextLevelLink"))

                Dim pick As New SitePage("/gen/SelectChangeByFields.aspx?changeByStr=&gid=SAMPLEf&fieldtype=f&ctlid=changeByDia", cookies)
                Dim code As String = Regex.Match(pick.Html, "name=""([^""]*selected)""[^>]*/>[^<]*</td><td>code</td>").Groups(1).Value
                pick.PostBack(code, "on", "btnOK", "OK")
                Assert.Contains("closeDialog('code,')", pick.Html)
                Dim field As SitePage = added.Page()
                Click(field, "Save", "changeby", "code,")
                Assert.Contains(Saved, field.Html)
                Dim list As New SitePage("/gen/ChangeByList.aspx?fid=code&gid=SAMPLEf&tbname=apfield&changeby=changeby", cookies)
                Assert.Contains("<td>extra</td><td>Extra</td>", list.Html)
            End Using
        End Sub

        ' The detail setting of a select-form field (codeft 11) and of an import button (16): built in
        ' SetiSelectForm / SetImportData (XML RVOTHER/RVFIELD/RVQUERY, read back into the dialog), stored
        ' in the field's msgval and used by SAMPLE's form for its dialog.
        <Fact>
        Public Sub ImportButtonAndSelectFormSettingsAreBuiltAndStored()
            Dim cookies As CookieContainer = LoggedIn()
            Const Sql As String = "select code, name from sample where code like '@@code#r@@%'"
            Dim selectForm As New SitePage("/gen/SetiSelectForm.aspx?DataSchema=SAMPLEf", cookies)
            Submit(selectForm, "DDLConditions", Sql, "ExecuteBtn", "x")
            Assert.Equal("code;name;", Options(selectForm.Html, "datatextd"))
            Assert.Matches("<td>code</td><td><input type=""text"" value=""code"" name=""QueryGrid", selectForm.Html)
            Dim xml As String = "<SelectForm><RVOTHER><DataSchema></DataSchema><tWidth>640</tWidth><tHeight>480</tHeight><IsQuery>1</IsQuery>" &
                "<SettingType>0</SettingType><DataSource>" & WebUtility.HtmlEncode(Sql) & "</DataSource><DataTextD>name</DataTextD><DataValueD>code</DataValueD>" &
                "<DataTextL></DataTextL><ExtbName>sample</ExtbName><JoinConditions></JoinConditions></RVOTHER>" &
                "<RVFIELD><fid>code</fid><fname>Code</fname><porder>010</porder></RVFIELD></SelectForm>"
            selectForm = New SitePage("/gen/SetiSelectForm.aspx?DataSchema=SAMPLEf", cookies)
            Submit(selectForm, "XmlSetting", xml, "XmlBtn", "x")
            Assert.Equal("640", Value(selectForm.Html, "tWidth"))
            Assert.Contains("<option selected=""selected"" value=""name"">", selectForm.Html)
            Assert.Contains("value=""Code"" name=""ContentGrid", selectForm.Html)

            Dim import As String = "<ImportData><RVOTHER><DataSchema>SAMPLEg</DataSchema><tWidth>700</tWidth><tHeight>400</tHeight><IsQuery>1</IsQuery>" &
                "<TargetDataSchema></TargetDataSchema></RVOTHER><RVQUERY><fid>code</fid><fid2>code</fid2><isdisplay>0</isdisplay></RVQUERY></ImportData>"
            Dim importData As New SitePage("/gen/SetImportData.aspx?DataSchema=SAMPLEf", cookies)
            Submit(importData, "XmlSetting", import, "XmlBtn", "x")
            Assert.Equal("700", Value(importData.Html, "tWidth"))
            Assert.Contains("<option selected=""selected"" value=""SAMPLEg"">", importData.Html)
            Assert.Matches(New Regex("<td>code</td><td>[^<]*</td><td><select[^>]*>((?!</select>).)*<option selected=""selected"" value=""code"">", RegexOptions.Singleline), importData.Html)

            Using added As New AddedField(cookies, "codeft", "11", "msgval", xml)
                Assert.Contains("SelectForm(&#39;extra&#39;,&#39;../common/QueryHandle.aspx?gid=SAMPLEf&amp;fid=extra&#39;,640,480,false)", New SitePage("/common/headform.aspx?gid=SAMPLEf&npg=newload", cookies).Html)
                Dim field As SitePage = added.Page()
                Assert.Contains(">明細設定<", field.Html)
                Click(field, "Save", "codeft", "16", "msgval", import)
                Dim form As New SitePage("/common/headform.aspx?gid=SAMPLEf&npg=newload", cookies)
                Assert.Contains("Array_Parameters+='code=code,';", form.Html)
                Assert.Contains("BelnerenScript_WebControls_ImportButton_ShowModelDailogs(""extra"",""extra"",""SAMPLEf"",""700"",""400"", Array_Parameters)", form.Html)
            End Using
        End Sub

        ' A link set from a grid field (gen01fieldg's "..."): its parameters take values from the grid's
        ' query fields; the target is the program's own page (codeap not 01).
        <Fact>
        Public Sub NextLevelLinkOfAGridFieldOffersItsQueryFields()
            Dim page As New SitePage("/gen/SetNextLevelLink.aspx?sourcedataschema=SAMPLEg&gid=ACT010306&courseid=code@Q&ctlid=nextlevellink", LoggedIn())
            Assert.Equal("../ACT/ACT010306.aspx", Value(page.Html, "NextLevelLink"))
            Assert.Equal(";code;name;", Options(page.Html, "QueryDDL"))
            Dim row As Match = Regex.Match(page.Html, "<td>courseid</td><td>[^<]*</td><td iValue=""Q"">.*?</td><td iValue=""code"">(.*?)</td>", RegexOptions.Singleline)
            Assert.True(row.Success, page.Html)
            Assert.Contains("<option selected=""selected"" value=""code"">", row.Groups(1).Value)
        End Sub

        ' gen09fieldg's grid defaults (codedfg, changebyg) and their list: the fields whose grid value
        ' changes by a field, with the default flags the grid shares with the form.
        <Fact>
        Public Sub ChangeByListShowsTheGridDefaults()
            Dim cookies As CookieContainer = LoggedIn()
            Using added As New AddedField(cookies)
                Dim grid As New SitePage("/gen/gen09fieldg.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=extra", cookies)
                Click(grid, "Save", "codedfg", "dc", "changebyg", "code,", "definedfg", "Extra default", "insertdf", "on")
                Assert.Contains(Saved, grid.Html)
                Dim list As New SitePage("/gen/ChangeByList.aspx?fid=code&gid=SAMPLEf&tbname=apfield&changeby=changebyg", cookies)
                Assert.Contains("<td>extra</td><td>Extra</td><td>Constant</td><td>code,</td><td>Extra default</td><td>1</td><td>0</td><td>0</td>", list.Html)
            End Using
        End Sub

        ' HelpFieldTitle: the tooltips of a program's displayed fields, saved for the ticked rows.
        <Fact>
        Public Sub HelpFieldTitleSavesTheTooltipOfAField()
            Dim cookies As CookieContainer = LoggedIn()
            Using added As New AddedField(cookies)
                Dim help As New SitePage("/gen/HelpFieldTitle.aspx?pgid=SAMPLE", cookies)
                Dim row As Match = Regex.Match(help.Html, "name=""([^""]*)\$ck""[^>]*/></td><td>Extra</td><td>extra</td><td>SAMPLEf</td>")
                Assert.True(row.Success, help.Html)
                Submit(help, row.Groups(1).Value & "$ck", "on", row.Groups(1).Value & "$ft", "extra tip", "SaveBtn", "存檔")
                Assert.Equal("extra tip", Value(added.Page().Html, "fieldtip"))
            End Using
        End Sub

        ' imagePreviewSelect: the spec image of a form goes to ~/GenSpecImage/<gid>/ and its name back to
        ' the opener; without a file the page says so.
        <Fact>
        Public Sub SpecImageIsUploadedAndAnEmptyFileIsRefused()
            Dim cookies As CookieContainer = LoggedIn()
            Const Url As String = "/gen/imagePreviewSelect.aspx?gid=SAMPLEf&imagefilename=&modelpgid=SAMPLE"
            Dim page As New SitePage(Url, cookies)
            Dim html As String = PostFile(Url, cookies, page.Html, "UploadBtn", "File1", "extra.png", "extra image")
            Dim name As String = Regex.Match(html, "ReturnV\(""(SAMPLE_\d{14}\.png)""\)").Groups(1).Value
            Assert.NotEqual("", name)
            Assert.Equal("extra image", New SitePage("/GenSpecImage/SAMPLEf/" & name, cookies).Html)
            Assert.Contains("src=""../GenSpecImage/SAMPLEf/" & name & """", New SitePage("/gen/imagePreviewSelect.aspx?gid=SAMPLEf&imagefilename=" & name & "&modelpgid=SAMPLE", cookies).Html)
            html = PostFile(Url, cookies, page.Html, "UploadBtn", "File1", "", "")
            Assert.Contains("var errmsg=""Please Select a file that you want to upload"";", html)
        End Sub

        ' Only an image is taken as a spec image: a text file is refused and no name goes back.
        <Fact>
        Public Sub SpecImageRefusesAFileThatIsNotAnImage()
            Dim cookies As CookieContainer = LoggedIn()
            Const Url As String = "/gen/imagePreviewSelect.aspx?gid=SAMPLEf&imagefilename=&modelpgid=SAMPLE"
            Dim html As String = PostFile(Url, cookies, New SitePage(Url, cookies).Html, "UploadBtn", "File1", "extra.txt", "extra text")
            Assert.Contains("var errmsg=""Invalid file type"";", html)
            Assert.DoesNotContain("ReturnV(", html)
        End Sub

        ' The other field pages and dialogs at the addresses the tree and the group pages open them with,
        ' each showing the metadata it is for (a query field of ACT010105 is one the XML file leaves
        ' columns out of).
        <Theory>
        <InlineData("gen03field.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name", "value=""Name"" name=""fname""")>
        <InlineData("gen08fieldg.aspx?pid=ACT&pgid=ACT010105&gid=ACT010105&fid=groupid&menucode=q", "value=""groupid"" name=""fname""")>
        <InlineData("gen09fieldg.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name", "value=""Name"" name=""fname""")>
        <InlineData("gen09fieldgf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name", "value=""Name"" name=""fname""")>
        <InlineData("ReportField.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name", "value=""Name"" name=""fname""")>
        <InlineData("setJavaScript.aspx?pt=js&gid=SAMPLEf&pgid=SAMPLE&fid=name&codeft=01&pagetype=f", "TrFieldShow(&#39;01&#39;,&#39;f&#39;,&#39;&#39;,&#39;qty&#39;)")>
        <InlineData("setJavascriptAll.aspx?gid=SAMPLEf", "<td>qty</td><td>Qty</td>")>
        <InlineData("setStyle.aspx?styleStr=width:100px;", "value=""width:100px;"" name=""styleText""")>
        <InlineData("selectTableName.aspx?queryName=samp", "<option value=""sample"">sample</option>")>
        <InlineData("setRequestQueryString.aspx?pgid=SAMPLE", "new Array('SAMPLEg','SAMPLEf');")>
        <InlineData("gen01PageSelectFields.aspx?gid=SAMPLEf&tabid=1", "<td>qty</td><td>Qty</td><td>1</td><td>3</td>")>
        <InlineData("gen01PageDesigner.aspx?gid=SAMPLEf", "tdClick('0',document.getElementById('layoutTable').rows[0].cells[0]);")>
        <InlineData("gen01PageHtmlForm.aspx?gid=SAMPLEf", "name=""document""")>
        <InlineData("SetExpression.aspx", "name=""gid""")>
        Public Sub PageOpensWithItsMetadata(ByVal url As String, ByVal shown As String)
            Assert.Contains(shown, New SitePage("/gen/" & url, LoggedIn()).Html)
        End Sub

        ' setStyle's page method gives a setting of a field from the metadata; a field that is not there
        ' (one not saved yet) gives an empty one.
        <Fact>
        Public Sub SetStyleGivesAFieldsSettingAndEmptyForAFieldNotThere()
            Dim cookies As CookieContainer = LoggedIn()
            Assert.Equal("{""d"":""Name""}", PageMethod("/gen/setStyle.aspx/getValue", "{""gid"":""SAMPLEf"",""fid"":""name"",""fieldName"":""fname"",""tbName"":""apfield""}", cookies))
            Assert.Equal("{""d"":""""}", PageMethod("/gen/setStyle.aspx/getValue", "{""gid"":""SAMPLEf"",""fid"":""extra"",""fieldName"":""fname"",""tbName"":""apfield""}", cookies))
        End Sub

        ' ReportExcute runs the SQL of a group's report or batch: with that field empty it says so with
        ' its own message (NotSettingSql, NotSave) and closes.
        <Fact>
        Public Sub EmptyReportSqlShowsThePagesOwnMessage()
            Dim page As New SitePage("/gen/ReportExcute.aspx?currentgid=SAMPLEg&fid=report_qryfilter", LoggedIn())
            Assert.Contains("alert('Ex.\n1.未設定報表的查詢語句!\n2.資料尚未儲存，是否離開?');window.close();", page.Html)
        End Sub

    End Class
End Namespace
