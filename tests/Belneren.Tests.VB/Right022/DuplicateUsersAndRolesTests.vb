Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Xunit

Namespace Right022
    ' 022's Users (pop010101) and Roles (pop010102) from the POP menu (container pghandle1, its headgrid
    ' and headform frames): an add of an id that exists is refused and leaves that user's roles or that
    ' role's members as they were; a delete answers with one page, the form's new entry.
    Public Class DuplicateUsersAndRolesTests

        ''' <summary>
        ''' Six hex characters of a fresh GUID, so the ids a test adds don't collide with rows left
        ''' by earlier runs; xUnit builds a new instance for each test, so each test gets its own
        ''' suffix.
        ''' </summary>
        Private ReadOnly run As String = Guid.NewGuid().ToString("N").Substring(0, 6)
        ''' <summary>
        ''' One logged-in administrator session whose cookies every request of the instance reuses.
        ''' </summary>
        Private ReadOnly admin As CookieContainer = ProgramContainerTests.LoggedIn()

        ' The program's frame (headgrid or headform) as its menu link's container holds it.
        Private Function Frame(ByVal pgid As String, ByVal name As String) As SitePage
            ' Takes the container path from the POP menu's loadpg link for pgid. For example,
            ' loadpg('../common/x.aspx','pop010101' gives x.aspx.
            Dim link As Match = Regex.Match(ProgramContainerTests.Menu(admin, "POP", "apmenu", ""), "loadpg\('\.\./common/([^']*)','" & pgid & "'")
            Dim container As New SitePage("/common/" & link.Groups(1).Value & "?pgid=" & pgid, admin)
            ' Captures the named frame's src after its leading "..". For example,
            ' src="../POP/a.aspx?p=1&amp;q=2" yields "/POP/a.aspx?p=1&amp;q=2", which HtmlDecode
            ' turns into a real query.
            Dim src As Match = Regex.Match(container.Html, "name=""" & name & """[^>]*src=""\.\.([^""]*)""")
            Assert.True(src.Success, container.Html)
            Return New SitePage(WebUtility.HtmlDecode(src.Groups(1).Value), admin)
        End Function

        ' The form's New button (btnbf: the same page with npg=newload).
        Private Function NewForm(ByVal pgid As String) As SitePage
            ' The greedy [\s\S]* keeps the last action attribute. A leading "./" or "/" and its
            ' query are dropped, so action="./f.aspx?x=1" becomes /POP/f.aspx?npg=newload.
            Return New SitePage(Regex.Replace(Frame(pgid, "headform").Html, "[\s\S]*action=""\.?/?([^""?]*)[\s\S]*", "/POP/$1") & "?npg=newload", admin)
        End Function

        ' The form that the list's link of key opens.
        Private Function Opened(ByVal pgid As String, ByVal key As String) As SitePage
            ' Matches the first href whose value holds "=key", ended by a quote or followed by
            ' "&", so a longer id that begins with the key doesn't match.
            Dim href As Match = Regex.Match(Frame(pgid, "headgrid").Html, "href=['""]([^'""]*=" & key & "(&[^'""]*)?)['""]")
            Assert.True(href.Success, key)
            Return New SitePage("/POP/" & WebUtility.HtmlDecode(href.Groups(1).Value), admin)
        End Function

        <Fact>
        Public Sub RefusedDuplicateUserKeepsItsRolesAndItsDeleteAnswersOnce()
            Dim user As String = "usr" & run, role As String = "ROL" & run
            ' The role is saved first, so the user's save can name it in TextValue as the user's
            ' role.
            NewForm("pop010102").PostBack("RoleID", role, "RoleName", "role " & run, "TextValue", "", "btnhandle1$buttonclick", "upd")
            NewForm("pop010101").PostBack("empid", user, "empname", "user " & run, "userpwd", "pw", "TextValue", role, "btnhandle1$buttonclick", "upd")
            ' A second add with the same empid but other name, password and an empty role list.
            ' The later check shows the stored roles survive it.
            Dim refused As String = NewForm("pop010101").PostBack("empid", user, "empname", "other", "userpwd", "x", "TextValue", "", "btnhandle1$buttonclick", "upd")
            Assert.Contains("存檔失敗", refused)
            Dim edit As SitePage = Opened("pop010101", user)
            ' The search starts at the userole list, so the option must belong to that list.
            Assert.Contains("<option value=""" & role & """>", edit.Html.Substring(edit.Html.IndexOf("id=""userole""")))

            ' The .x and .y fields are what a browser posts for an image-button click on the
            ' confirm button.
            Dim deleted As String = edit.PostBack("empid", user, "empname", "", "userpwd", "", "TextValue", "", "btnhandle1$buttonclick", "yes", "btnhandle1$btnyes.x", "3", "btnhandle1$btnyes.y", "4")
            ' A single "<html" means the delete answered with one page and not two pages joined.
            Assert.Single(Regex.Matches(deleted, "<html"))
            Assert.DoesNotContain("存檔失敗", deleted)
            Assert.DoesNotContain(">" & user & "</a>", Frame("pop010101", "headgrid").Html)
            ' Cleanup only: the role outlives the user, so it is removed last.
            Opened("pop010102", role).PostBack("RoleID", role, "RoleName", "", "TextValue", "", "btnhandle1$buttonclick", "yes")
        End Sub

        <Fact>
        Public Sub RefusedDuplicateRoleKeepsItsMembersAndItsDeleteAnswersOnce()
            Dim user As String = "mbr" & run, role As String = "GRP" & run
            NewForm("pop010101").PostBack("empid", user, "empname", "member " & run, "userpwd", "pw", "TextValue", "", "btnhandle1$buttonclick", "upd")
            ' The user exists first, so the role's save can list it in TextValue as a member.
            NewForm("pop010102").PostBack("RoleID", role, "RoleName", "role " & run, "TextValue", user, "btnhandle1$buttonclick", "upd")
            Dim refused As String = NewForm("pop010102").PostBack("RoleID", role, "RoleName", "other", "TextValue", "", "btnhandle1$buttonclick", "upd")
            Assert.Contains("資料已經存在!", refused)
            Dim edit As SitePage = Opened("pop010102", role)
            Assert.Contains("<option value=""" & user & """>", edit.Html.Substring(edit.Html.IndexOf("id=""userid""")))

            ' TextValue still names the member, as the opened form would post it, while the role
            ' is deleted.
            Dim deleted As String = edit.PostBack("RoleID", role, "RoleName", "", "TextValue", user, "btnhandle1$buttonclick", "yes", "btnhandle1$btnyes.x", "3", "btnhandle1$btnyes.y", "4")
            Assert.Single(Regex.Matches(deleted, "<html"))
            Assert.DoesNotContain("Thread was being aborted", deleted)
            Assert.DoesNotContain(">" & role & "</a>", Frame("pop010102", "headgrid").Html)
            ' Cleanup only: the member user is removed after its role is gone.
            Opened("pop010101", user).PostBack("empid", user, "empname", "", "userpwd", "", "TextValue", "", "btnhandle1$buttonclick", "yes")
        End Sub

    End Class
End Namespace
