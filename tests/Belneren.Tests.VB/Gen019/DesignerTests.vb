Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC

Namespace Gen019
    ' The designer of 019 on the running site, behind the login: the frameset /gen/gen01.aspx that the
    ' GEN menu opens, its trees and their service, processes and menu codes, program models and their
    ' form groups, step maps. The site has no licence.
    Public Class DesignerTests

        Private ReadOnly d As New Designer

        ' The GEN menu of the portal offers the designer (program GEN0101, its own page gen01.aspx);
        ' the frameset puts the tree on the left and a new process on the right.
        <Fact>
        Public Sub DesignerFramesetOpensFromTheGenMenu()
            Assert.Contains("loadpg('../common/pghandleb.aspx','GEN0101'", d.Menu("GEN"))
            Dim frames As String = d.Open("/gen/gen01.aspx").Html
            Assert.Matches("<frame name=""head""[^>]*src=""gen01top.aspx""", frames)
            Assert.Matches("<frame name=""left""[^>]*src=""gen01g.aspx""", frames)
            Assert.Matches("<frame name=""right""[^>]*src=""gen01process.aspx\?npg=newload""", frames)
            Dim tree As String = d.Open("/gen/gen01g.aspx").Html
            Assert.Contains("href='gen01process.aspx?pid=ACT' target=right", tree)
            Assert.DoesNotContain("approcess_GEN", tree)
        End Sub

        <Fact>
        Public Sub NewProcessWithTwoMenuCodesIsSaved()
            d.NewProcess(d.Run, "Process " & d.Run)
            d.MenuCodes(d.Run, "01", "Setup", "02", "Reports")
            Dim process As String = d.Open("/gen/gen01process.aspx?pid=" & d.Run).Html
            Assert.Contains("value=""Process " & d.Run & """", process)
            Assert.Equal(4, Regex.Matches(process, "ColumnName=""(code|fname)"" iValue=""(01|Setup|02|Reports)""").Count)
            Assert.Contains("gen01process.aspx?pid=" & d.Run & "' target=right", d.Open("/gen/gen01g.aspx").Html)
        End Sub

        ' An empty id is the page's own check: the id is required (its title in the message) and Save
        ' runs the checks before it posts.
        <Fact>
        Public Sub ProcessWithoutIdIsStoppedByThePageCheck()
            Dim html As String = d.Open("/gen/gen01process.aspx?npg=newload").Html
            Assert.Contains("BelnerenScript.WebControls.AddSubmit(document.getElementById(""pid""),""系統代號"");", html)
            Assert.Contains("onclick=""SaveProcess(&#39;Save&#39;)""", html)
            Assert.Contains("function SaveProcess(tag) { if (typeof (BelnerenScript) == 'undefined' || BelnerenScript.WebControls.OnSubmit()) __doPostBack('btn', tag); }", html)
        End Sub

        ' AddApmodeg keeps the page it works on per request: another request's AddPgid, on a thread of its
        ' own, leaves this one's page and table in place (a code that adds no group: nothing is stored).
        <Fact>
        Public Sub AddPgidOfAnotherRequestLeavesThePageOfThisOne()
            Belneren.Web.Gen.Business.AddApmodeg.AddPgid("P1", "PAGE1", "comp", "", "01", "")
            Dim other As New Threading.Thread(Sub() Belneren.Web.Gen.Business.AddApmodeg.AddPgid("P2", "PAGE2", "apuser", "", "01", ""))
            other.Start()
            other.Join()
            Assert.Equal("PAGE1", Belneren.Web.Gen.Business.AddApmodeg._pgid)
            Assert.Equal("comp", Belneren.Web.Gen.Business.AddApmodeg._tbnamem)
        End Sub

        ' codept 01 on an existing table: a grid and a form group with the table's key as their field;
        ' the program is in the tree, in the portal's menu under its process and opens in its container.
        <Fact>
        Public Sub NewProgramHasItsGroupsAndOpensThroughTheContainer()
            Dim pgid As String = d.Program("01")
            Dim tree As String = d.Open("/gen/gen01g.aspx?npg=apmodelg").Html
            Assert.Contains("gen01modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & "g' target=right", tree)
            Assert.Contains("gen01modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & "f' target=right", tree)
            Assert.Contains("loadpg('../common/pghandle1.aspx','" & pgid & "'", d.Menu(d.Run))
            Dim container As String = d.Open("/common/pghandle1.aspx?pgid=" & pgid).Html
            Assert.Contains("src=""headgrid.aspx?gid=" & pgid & "g""", container)
            Assert.Contains("src=""headform.aspx?gid=" & pgid & "f&amp;npg=newload""", container)
            Assert.Matches("<input [^>]*name=""compid""", d.Open("/common/headform.aspx?gid=" & pgid & "f&npg=newload").Html)
        End Sub

        ' The fields picked in a form group are saved with it and the program's form shows them.
        <Fact>
        Public Sub FormGroupTakesFieldsOfItsTable()
            Dim pgid As String = d.Program("01")
            Dim group As SitePage = d.Open("/gen/gen01modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & "f")
            Assert.Contains("shortname;", Designer.Options(group.Html, "fid"))
            Assert.Equal("compid;", Designer.Options(group.Html, "fid2"))
            group.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "numonpage", "2", "selectedValue", "shortname,longname")
            Assert.Equal("儲存成功!", Designer.Alert(group.Html))
            Assert.Equal("compid;shortname;longname;", Designer.Options(group.Html, "fid2"))
            Dim form As String = d.Open("/common/headform.aspx?gid=" & pgid & "f&npg=newload").Html
            Assert.Matches("<input [^>]*name=""shortname""", form)
            Assert.Matches("<input [^>]*name=""longname""", form)
        End Sub

        ' A new group (npg=newload) under the program opened last: its parent and form page lists hold
        ' the groups of that program.
        <Fact>
        Public Sub NewGroupListsTheGroupsOfItsProgram()
            Dim pgid As String = d.Program("01")
            d.Open("/gen/gen01modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & "g")
            Dim html As String = d.Open("/gen/gen01modelg.aspx?npg=newload").Html
            Assert.Equal(pgid & "g;", Designer.Options(html, "parentpage"))
            Assert.Equal(pgid & "f;", Designer.Options(html, "formpage"))
        End Sub

        ' A group deleted in another window and then saved here: the update fails, the page says so
        ' and saves no fields picked on it for that group.
        <Theory>
        <InlineData("gen01modelg", "01", "f", "selectedValue")>
        <InlineData("gen02modelg", "04", "", "selectedValue1")>
        Public Sub GroupDeletedElsewhereTakesNoFieldsOnSave(ByVal page As String, ByVal codept As String, ByVal formtype As String, ByVal picked As String)
            Dim pgid As String = d.Program(codept)
            Dim url As String = "/gen/" & page & ".aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & formtype
            Dim group As SitePage = d.Open(url)
            d.Open(url).PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Del")
            group.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "numonpage", "2", picked, "shortname")
            Assert.Contains("original record", Designer.Alert(group.Html))
        End Sub

        ' gen01.asmx hands the tree the children of a node: the menus of a process, the groups of a
        ' program with its page type.
        <Fact>
        Public Sub TreeServiceGivesTheChildrenOfANode()
            Dim soap As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
                "<GetMenus xmlns=""http://tempuri.example/gen/""><TbName>{0}</TbName><Pid>{1}</Pid><MenuCode></MenuCode></GetMenus></soap:Body></soap:Envelope>"
            Dim menus As String = d.Post("/gen/gen01.asmx", "text/xml; charset=utf-8", String.Format(soap, "apmenu", "ACT"), "SOAPAction", """http://tempuri.example/gen/GetMenus""")
            Assert.Contains("<code>01</code><name>Setup</name>", menus)
            Dim groups As String = d.Post("/gen/gen01.asmx", "text/xml; charset=utf-8", String.Format(soap, "apmodelg", "ACT010101"), "SOAPAction", """http://tempuri.example/gen/GetMenus""")
            Assert.Matches("<gid>ACT010101g</gid>(<\w+>[^<]*</\w+>|<\w+ />)*<formtype>g</formtype><formpage>[^<]*</formpage><codept>01</codept>", groups)
        End Sub

        ' gen01Grid is the licensed tree: without a licence it lists nothing.
        <Fact>
        Public Sub UnlicensedOnePageTreeShowsNothing()
            Dim html As String = d.Open("/gen/gen01Grid.aspx?npg=apmodelg").Html
            Assert.Contains("var str1="""";", html)
            Assert.DoesNotContain("approcess_", html)
        End Sub

        ' gen01Form saves a new program with its groups and shows the fields of its form group.
        <Fact>
        Public Sub OnePageModelSavesAProgramWithItsGroups()
            d.NewProcess(d.Run, "Process " & d.Run)
            Dim page As SitePage = d.Open("/gen/gen01Form.aspx?npg=newload")
            page.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "pgid", d.Run & "P2", "name", "One page", "pid", d.Run,
                          "porder", "2", "codept", "01", "codeap", "01", "isdisplay", "on", "tbnamem", "comp", "qrycheck", "on")
            Assert.Equal("儲存成功!", Designer.Alert(page.Html))
            Assert.Contains("gen01Grid.aspx?npg=apmodelg", page.Html)
            Dim model As String = d.Open("/gen/gen01Form.aspx?pgid=" & d.Run & "P2&pid=" & d.Run).Html
            Assert.Contains("value=""" & d.Run & "P2f""", model)
            Assert.Matches("ColumnName=""fid"" iValue=""compid""", model)
        End Sub

        ' The older pages of a model and of a group open a record of the store.
        <Fact>
        Public Sub OlderModelAndGroupPagesOpenARecord()
            Dim model As SitePage = d.Open("/gen/gen02model.aspx?pgid=ACT010101")
            Assert.Contains("value=""Account groups""", model.Html)
            Assert.Contains("value=""actgroup""", model.Html)
            For Each page As String In New String() {"gen03modelg", "gen05modelg"}
                Dim html As String = d.Open("/gen/" & page & ".aspx?gid=ACT010101f").Html
                Assert.Matches("<option selected=""selected"" value=""ACT010101"">", html)
            Next
        End Sub

        ' A key that finds no record: the page shows the query's error and still answers.
        <Theory>
        <InlineData("gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=nosuch")>
        <InlineData("gen02modelg.aspx?gid=NOSUCH")>
        <InlineData("gen03modelg.aspx?gid=NOSUCHf")>
        <InlineData("gen05modelg.aspx?gid=NOSUCHf")>
        <InlineData("gen01modelg.aspx?gid=NOSUCHf")>
        Public Sub PageOfAMissingRecordShowsTheQueryError(ByVal url As String)
            Assert.Contains("find the record", Designer.Alert(d.Open("/gen/" & url).Html))
        End Sub

        ' A process deleted in gen mode (the gen01Grid tree) opens the new entry in gen mode again.
        <Fact>
        Public Sub ProcessDeletedInGenModeStaysInGenMode()
            d.NewProcess(d.Run, "Process " & d.Run)
            Dim page As SitePage = d.Open("/gen/gen01process.aspx?pid=" & d.Run & "&mode=gen")
            page.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Del")
            Assert.Contains("gen01process.aspx?npg=newload&mode=gen'", page.Html)
        End Sub

        ' A statistics program (04): its group takes group fields.
        <Fact>
        Public Sub StatisticsGroupSavesItsGroupFields()
            Dim pgid As String = d.Program("04")
            Dim group As SitePage = d.Open("/gen/gen02modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid)
            group.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "tbname", "comp", "numonpage", "10", "selectedValue1", "shortname")
            Assert.Equal("儲存成功!", Designer.Alert(group.Html))
            Assert.Equal("shortname;", Designer.Options(group.Html, "fid2"))
        End Sub

        ' A batch program (03): its group takes the fields named in allfields.
        <Fact>
        Public Sub BatchGroupSavesItsFields()
            Dim pgid As String = d.Program("03")
            Dim group As SitePage = d.Open("/gen/gen08modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid)
            group.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "tbname", "comp", "numonpage", "10", "TimeOut", "30",
                           "allfields", "compid,longname", "allfieldstype", "System.String,System.String", "selectedValue1", "compid,longname")
            Assert.Equal("儲存成功!", Designer.Alert(group.Html))
            Assert.Equal("compid;longname;", Designer.Options(group.Html, "fid2"))
        End Sub

        ' A report program (05): unlicensed, its header leaves the application kind shut; its fields
        ' are saved.
        <Fact>
        Public Sub ReportHeadSavesItsFieldsAndUnlicensedKeepsTheKindShut()
            Dim pgid As String = d.Program("05")
            Dim head As SitePage = d.Open("/gen/ReportHead.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid)
            Assert.Matches("<select [^>]*disabled=""disabled""[^>]*id=""codeap""|<select [^>]*id=""codeap""[^>]*disabled=""disabled""", head.Html)
            head.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "tbname", "comp", "numonpage", "20", "timeout", "30",
                          "allfields", "compid,shortname", "allfieldstype", "System.String,System.String", "selectedValue1", "compid,shortname")
            Assert.Equal("儲存成功!", Designer.Alert(head.Html))
            Assert.Equal("compid;shortname;", Designer.Options(head.Html, "fid2"))
        End Sub

        ' A batch or report group saved as new under the id of a group that exists: the insert fails
        ' and the fields picked on the page are not saved into that group.
        <Theory>
        <InlineData("gen08modelg", "03", "TimeOut")>
        <InlineData("ReportHead", "05", "timeout")>
        Public Sub NewGroupUnderATakenIdLeavesTheFieldsOfThatGroup(ByVal page As String, ByVal codept As String, ByVal timeout As String)
            Dim pgid As String = d.Program(codept)
            Dim url As String = "/gen/" & page & ".aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid
            Dim fields As String = Designer.Options(d.Open(url).Html, "fid2")
            Dim group As SitePage = d.Open("/gen/" & page & ".aspx?npg=newload")
            group.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "pid", d.Run, "pgid", pgid, "gid", pgid, "tbname", "comp", "numonpage", "10", timeout, "30",
                           "allfields", "shortname,longname", "allfieldstype", "System.String,System.String", "selectedValue1", "shortname,longname")
            Assert.NotEqual("儲存成功!", Designer.Alert(group.Html))
            Assert.Equal(fields, Designer.Options(d.Open(url).Html, "fid2"))
        End Sub

        ' A step map (gen02) and a step saved in its dialog (gen01Handle frames gen02detail).
        <Fact>
        Public Sub StepMapSavesAStepThroughItsDialog()
            Dim pgid As String = d.Program("01")
            Dim map As SitePage = d.Open("/gen/gen02.aspx?npg=newload")
            map.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "pgid", d.Run & "ST", "name", "Steps", "pid", d.Run, "porder", "3")
            Assert.Equal("儲存成功!", Designer.Alert(map.Html))
            Dim handle As String = d.Open("/gen/gen01Handle.aspx?mode=gen02detail&pid=" & d.Run & "&pgid=" & d.Run & "ST").Html
            Dim src As String = Net.WebUtility.HtmlDecode(Regex.Match(handle, "<iframe [^>]*src=""([^""]*)""").Groups(1).Value)
            Assert.StartsWith("gen02detail.aspx?", src)
            Dim stepPage As SitePage = d.Open("/gen/" & src)
            stepPage.PostBack("__EVENTTARGET", "pid2", "pid2", d.Run)
            stepPage.PostBack("maintitle", "Companies", "targetchild", "1", "pid2", d.Run, "ghid", pgid, "updtime", "1", "btnSave", "x")
            Assert.Contains("imd.close();", stepPage.Html)
            Assert.Matches("<td>" & d.Run & "ST_1</td><td>Companies</td><td>" & pgid & "</td>", d.Open("/gen/gen02.aspx?pgid=" & d.Run & "ST&pid=" & d.Run).Html)
        End Sub

    End Class
End Namespace
