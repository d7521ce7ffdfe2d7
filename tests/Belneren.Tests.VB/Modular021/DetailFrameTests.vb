Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC

Namespace Modular021
    ' Programs with a detail table made in the designer (gen01process, SetMenuCode, gen01model on samplehead with
    ' the detail table samplebody, gen01modelg, gen01fieldg) and opened from the EIPFREE menu through their
    ' container, as a user does: the master form hands its key to the detail grid and form frames.
    Public Class DetailFrameTests

        Private ReadOnly d As New Gen019.Designer

        ' The frames of the container (name, address).
        Private Shared Function Frames(ByVal html As String) As Dictionary(Of String, String)
            Dim found As New Dictionary(Of String, String)
            For Each m As Match In Regex.Matches(html, "<iframe name=""([^""]*)"" id=""[^""]*"" src=""([^""]*)""")
                found(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
            Next
            Return found
        End Function

        ' The address a page's script opens in a frame of its container.
        Private Shared Function FrameScript(ByVal html As String, ByVal frame As String) As String
            Return Regex.Match(html, "parent\.frames\['" & frame & "'\]\.location\.href='([^']*)'").Groups(1).Value
        End Function

        Private Shared Function Message(ByVal html As String, ByVal id As String) As String
            Return WebUtility.HtmlDecode(Regex.Match(html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value)
        End Function

        ' 17 and 20 get no detail form from AddApmodeg: the designer adds one as a new group in gen01modelg.
        ' The detail grid group is saved in gen01modelg as the page posts it (its empty qryfilter box posts
        ' whitespace); the detail grid's key links to the detail form (gen01fieldg, ishplink), which is
        ' bodyform3 for 09 and Nbodyform3 for 13.
        <Theory>
        <InlineData("07", "pghandle4", "bodyform")>
        <InlineData("09", "pghandle5", "bodyform3")>
        <InlineData("10", "pghandle6", "bodyform")>
        <InlineData("11", "pghandle7", "bodyform")>
        <InlineData("12", "pghandle7", "bodyform")>
        <InlineData("13", "pghandle9", "Nbodyform3")>
        <InlineData("17", "pghandle7", "bodyform")>
        <InlineData("20", "pghandle7", "bodyform")>
        Public Sub MasterWithTwoDetailRowsIsSavedListedAndOpened(ByVal codept As String, ByVal container As String, ByVal detailForm As String)
            Dim pgid As String = d.Run & "P" & codept
            d.NewProcess(d.Run, "Process " & d.Run)
            d.MenuCodes(d.Run, "01", "Setup")
            d.NewProgram(d.Run, pgid, codept, "samplehead", "samplebody")
            If codept = "17" Or codept = "20" Then
                Dim group As SitePage = d.Open("/gen/gen01modelg.aspx?npg=newload")
                Gen019.BrowserForm.Submit(group, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "gid", pgid & "bf", "formtype", "bf", "tbname", "samplebody",
                                      "numonpage", "2", "isadd", "on", "isupd", "on", "isdel", "on", "isswitch", "on", "selectedValue", "hid,bodyno")
                Assert.Equal("儲存成功!", Gen019.Designer.Alert(group.Html))
            End If
            Dim grid As SitePage = d.Open("/gen/gen01modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & "bg")
            Gen019.BrowserForm.Submit(grid, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "selectedValue", "item")
            Assert.Equal("儲存成功!", Gen019.Designer.Alert(grid.Html))
            Dim field As SitePage = d.Open("/gen/gen01fieldg.aspx?pid=" & d.Run & "&pgid=" & pgid & "&gid=" & pgid & "bg&fid=bodyno")
            Gen019.BrowserForm.Submit(field, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "ishplink", "on")
            Assert.Equal("儲存成功!", Gen019.Designer.Alert(field.Html))

            Assert.Contains("loadpg('../common/" & container & ".aspx','" & pgid & "'", d.Menu(d.Run))
            Dim frameOf As Dictionary(Of String, String) = Frames(d.Open("/common/" & container & ".aspx?pgid=" & pgid).Html)
            Dim form As String = "/common/" & If(frameOf.ContainsKey("formframe"), frameOf("formframe"), frameOf("headform"))
            Dim master As SitePage = d.Open(form)
            master.PostBack("hid", pgid, "btnupdate", "save")
            Assert.Equal("存檔完成", Message(master.Html, "msg"))
            Assert.Equal("bodygrid.aspx?gid=" & pgid & "bg&hid=" & pgid, FrameScript(master.Html, "bodygrid"))

            For Each row As String() In {New String() {"1", "新增完成"}, New String() {"2", "新增完成"}, New String() {"2", "存檔失敗"}}
                Dim detail As SitePage = d.Open("/common/" & FrameScript(master.Html, "bodyform"))
                detail.PostBack("hid", pgid, "bodyno", row(0), "btnhandle1$buttonclick", "upd", "btnhandle1$btnupdate.x", "1", "btnhandle1$btnupdate.y", "1")
                Assert.Equal(row(1), Message(detail.Html, "btnhandle1_msg1"))
            Next
            Dim details As String = d.Open("/common/" & FrameScript(master.Html, "bodygrid")).Html
            Dim links As MatchCollection = Regex.Matches(details, "href=""(" & detailForm & "\.aspx\?gid=" & pgid & "bf&amp;hid=&#39;" & pgid & "&#39;&amp;bodyno=&#39;\d&#39;)""")
            Assert.Equal(2, links.Count)
            Dim opened As String = d.Open("/common/" & WebUtility.HtmlDecode(links(0).Groups(1).Value)).Html
            Assert.Matches("value=""[12]""[^>]*readonly=""ReadOnly"" name=""bodyno""", opened)
            ' the master opened again by its key hands it on as well
            Assert.Equal(FrameScript(master.Html, "bodygrid"), FrameScript(d.Open(form.Replace("npg=newload", "hid='" & pgid & "'")).Html, "bodygrid"))
        End Sub

        ' Codept 20 (NTabPageFormMul): masters edited by several users while others open a detail form at the
        ' same time (btnhandleb's rights query is one PostgreSQL refuses) all save. A reader that failed gave
        ' its pooled connection back while Npgsql still used it, and the next request's transaction broke.
        <Fact>
        Public Sub TabbedMasterEditsSaveWhileOtherRequestsRun()
            Dim pgid As String = d.Run & "P20"
            d.NewProcess(d.Run, "Process " & d.Run)
            d.MenuCodes(d.Run, "01", "Setup")
            d.NewProgram(d.Run, pgid, "20", "samplehead", "samplebody")
            Dim group As SitePage = d.Open("/gen/gen01modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & "f")
            Gen019.BrowserForm.Submit(group, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "numonpage", "2", "selectedValue", "name")
            Assert.Equal("儲存成功!", Gen019.Designer.Alert(group.Html))
            Assert.Contains("loadpg('../common/pghandle7.aspx','" & pgid & "'", d.Menu(d.Run))
            Dim form As String = "/common/" & Frames(d.Open("/common/pghandle7.aspx?pgid=" & pgid).Html)("formframe")

            ServicePointManager.DefaultConnectionLimit = 20
            Dim failures As New Concurrent.ConcurrentBag(Of String)
            Threading.Tasks.Parallel.For(0, 16, New Threading.Tasks.ParallelOptions With {.MaxDegreeOfParallelism = 16},
                Sub(i)
                    Try
                        Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
                        If i Mod 2 = 1 Then
                            For j As Integer = 1 To 40
                                Dim other As New SitePage("/common/bodyform.aspx?gid=SAMPLEf&npg=newload", cookies)
                                If Not other.Html.Contains("name=""code""") Then failures.Add(Message(other.Html, "btnhandle1_msg1"))
                            Next
                            Return
                        End If
                        Dim master As New SitePage(form, cookies)
                        master.PostBack("hid", pgid & i, "name", "new", "btnupdate", "save")
                        For j As Integer = 1 To 20
                            ' the address the grid's link of a tabbed program opens (Hdb.GenerateGrid)
                            Dim edit As New SitePage("/common/NTabPageFormMul.aspx?gid=" & pgid & "f&hid='" & pgid & i & "'", cookies)
                            edit.PostBack("hid", pgid & i, "name", "edit " & j, "btnupdate", "save")
                            If Message(edit.Html, "msg") <> "存檔完成" Then failures.Add(Message(edit.Html, "msg"))
                        Next
                    Catch ex As WebException
                        failures.Add(ex.Message)
                    End Try
                End Sub)
            Assert.Empty(failures)
        End Sub

    End Class
End Namespace
