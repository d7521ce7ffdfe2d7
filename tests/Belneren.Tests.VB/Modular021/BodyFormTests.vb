Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC

Namespace Modular021
    ' The detail form bodyform.aspx as a container frames a program's bf group (&npg=newload), with its
    ' toolbar btnhandleb, on the running site: its messages come from the store's message table
    ' (xmldata/message.xml, Message.iMessage.GetMessage). SAMPLE's form group is the seeded metadata-only
    ' program the generic pages run on.
    Public Class BodyFormTests

        <Fact>
        Public Sub ToolbarShowsTheStoreMessagesOfAnInsertAndAnUpdate()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Dim code As String = "C" & Guid.NewGuid().ToString("N").Substring(0, 6)
            Dim form As New SitePage("/common/bodyform.aspx?gid=SAMPLEf&npg=newload", cookies)
            Try
                form.PostBack("code", code, "name", "body form", "qty", "1", "btnhandle1$buttonclick", "upd", "btnhandle1$btnupdate.x", "1", "btnhandle1$btnupdate.y", "1")
                Assert.Equal("新增完成", Message(form.Html))
                form.PostBack("code", code, "name", "changed", "qty", "2", "btnhandle1$buttonclick", "upd", "btnhandle1$btnupdate.x", "1", "btnhandle1$btnupdate.y", "1")
                Assert.Equal("修改完成", Message(form.Html))
            Finally
                Dim edit As New SitePage("/common/headform.aspx?gid=SAMPLEf&code='" & code & "'", cookies)
                edit.PostBack("code", code, "name", "changed", "qty", "2", "btndelete", "delete")
            End Try
        End Sub

        ' Opened with only its gid, the detail form shows the empty form to add a row; opened with a key
        ' whose value holds a plus sign (sent encoded, %2B), it shows that row.
        <Fact>
        Public Sub FormOpensEmptyWithoutAKeyAndARowByAKeyWithAPlusSign()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Assert.Contains("name=""code""", New SitePage("/common/bodyform.aspx?gid=SAMPLEf", cookies).Html)
            Dim run As String = MenuProgram.Rows(New String() {"+1", "plus row", "1"})
            Try
                Dim form As New SitePage("/common/bodyform.aspx?gid=SAMPLEf&code=" & WebUtility.UrlEncode("'" & run & "+1'"), cookies)
                Assert.Matches("value=""plus row""[^>]*name=""name""|name=""name""[^>]*value=""plus row""", form.Html)
            Finally
                Dim db As Belneren.Web.DataAccess.BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
                db.ExecuteSQL("delete from sample where code like '" & run & "%'")
                db.Dispose()
            End Try
        End Sub

        ' Opened with a key whose value holds an apostrophe (O'Neil), the detail form shows that row, and a
        ' confirmed delete (btnyes) removes that row alone.
        <Fact>
        Public Sub KeyWithAnApostropheOpensAndDeletesItsRowAlone()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            ' Rows writes its values as SQL literals: O''Neil is stored as O'Neil
            Dim run As String = MenuProgram.Rows(New String() {"O''Neil", "apostrophe row", "1"}, New String() {"O", "other row", "1"})
            Dim db As Belneren.Web.DataAccess.BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
            Try
                Dim form As New SitePage("/common/bodyform.aspx?gid=SAMPLEf&code=" & WebUtility.UrlEncode("'" & run & "O'Neil'"), cookies)
                Assert.Matches("value=""apostrophe row""[^>]*name=""name""|name=""name""[^>]*value=""apostrophe row""", form.Html)
                form.PostBack("btnhandle1$buttonclick", "yes", "btnhandle1$btnyes.x", "1", "btnhandle1$btnyes.y", "1")
                Assert.Equal("other row", Convert.ToString(db.ExecuteScalar("select string_agg(name, ',') from sample where code like '" & run & "%'")))
            Finally
                db.ExecuteSQL("delete from sample where code like '" & run & "%'")
                db.Dispose()
            End Try
        End Sub

        ' A display-only field (type 08, set on SAMPLEf's name in the designer) shows a stored value that
        ' holds an ampersand (Tom & Jerry) as text.
        <Fact>
        Public Sub DisplayOnlyFieldShowsItsStoredValueAsText()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Const field As String = "/gen/gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name"
            Dim run As String = MenuProgram.Rows(New String() {"1", "Tom & Jerry", "1"})
            Try
                Gen019.BrowserForm.Submit(New SitePage(field, cookies), "codeft", "08", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
                Dim form As New SitePage("/common/bodyform.aspx?gid=SAMPLEf&code=" & WebUtility.UrlEncode("'" & run & "1'"), cookies)
                Assert.Matches("<span id=""name""[^>]*>Tom &amp; Jerry</span>", form.Html)
            Finally
                Gen019.BrowserForm.Submit(New SitePage(field, cookies), "codeft", "01", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
                Dim db As Belneren.Web.DataAccess.BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
                db.ExecuteSQL("delete from sample where code like '" & run & "%'")
                db.Dispose()
            End Try
        End Sub

        ' A select-form field (type 11, set on SAMPLEf's name in the designer) that posts back on its own
        ' change runs HandlePostBack: qty, changed by name with the value of name (codedf 02), takes it.
        <Fact>
        Public Sub SelectFormFieldPostBackFillsTheFieldItChanges()
            Dim cookies As CookieContainer = ProgramContainerTests.LoggedIn()
            Const name As String = "/gen/gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=name"
            Const qty As String = "/gen/gen01fieldf.aspx?pid=POP&pgid=SAMPLE&gid=SAMPLEf&fid=qty"
            Try
                Gen019.BrowserForm.Submit(New SitePage(name, cookies), "codeft", "11", "msgval", "", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
                Gen019.BrowserForm.Submit(New SitePage(qty, cookies), "changeby", "name,", "codedf", "02", "definedf", "name", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
                Dim form As New SitePage("/common/bodyform.aspx?gid=SAMPLEf", cookies)
                form.PostBack("__EVENTTARGET", "name", "__EVENTARGUMENT", "", "code", "", "name", "7", "qty", "")
                Assert.Equal("7.00", Gen019.BrowserForm.Value(form.Html, "qty"))
            Finally
                Gen019.BrowserForm.Submit(New SitePage(qty, cookies), "changeby", "", "codedf", "", "definedf", "", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
                Gen019.BrowserForm.Submit(New SitePage(name, cookies), "codeft", "01", "msgval", "", "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save")
            End Try
        End Sub

        Private Shared Function Message(ByVal html As String) As String
            Return WebUtility.HtmlDecode(Regex.Match(html, "id=""btnhandle1_msg1""[^>]*>([^<]*)<").Groups(1).Value)
        End Function

    End Class
End Namespace
