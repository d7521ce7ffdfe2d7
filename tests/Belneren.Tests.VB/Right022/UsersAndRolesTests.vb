Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC
Imports Belneren.Web.DataAccess

Namespace Right022
    ' The POP module's Users (pop010101) and Roles (pop010102) of 022 on the running site, opened as the
    ' menu opens them: the menu's link, the container (pghandle1) and its frames, the form's New button
    ' (btnbf: the same page with npg=newload), Save (upd) and the confirmed Delete (yes).
    Public Class UsersAndRolesTests

        Private ReadOnly run As String = Guid.NewGuid().ToString("N").Substring(0, 6)
        Private ReadOnly admin As CookieContainer = Modular021.ProgramContainerTests.LoggedIn()

        ' The cookies of a login with the login page's method, or Nothing when it is refused.
        Private Shared Function Login(ByVal user As String, ByVal pwd As String) As CookieContainer
            Dim cookies As New CookieContainer
            Try
                Return If(Modular021.ProgramContainerTests.PageMethod("/EIPFREE/Login.aspx/LoginInSystem", "{""Userid"":""" & user & """,""userpwd"":""" & pwd & """,""LicenseKey"":"""",""LgType"":""zh-tw"",""VerifyCode"":"""",""_StoreId"":""""}", cookies) = "{""d"":true}", cookies, Nothing)
            Catch ex As WebException
                Return Nothing
            End Try
        End Function

        ' The programs that the menus of a module (each of its menu groups) link for the user.
        Private Shared Function Programs(ByVal cookies As CookieContainer, ByVal pid As String) As String
            Dim s As String = ""
            Dim groups As String = Modular021.ProgramContainerTests.Menu(cookies, pid, "apmenu", "")
            For Each g As Match In Regex.Matches(groups, "clickSubMenu\('" & pid & "','([^']*)'\)")
                Dim menu As String = Modular021.ProgramContainerTests.Menu(cookies, pid, "apmodel", g.Groups(1).Value)
                For Each m As Match In Regex.Matches(menu, "loadpg\('[^']*','([^']*)'")
                    s &= m.Groups(1).Value & ";"
                Next
            Next
            Return s
        End Function

        ' The program's container from the POP menu: its list and form frames (paths of the site).
        Private Function Frames(ByVal pgid As String) As String()
            Dim menu As String = Modular021.ProgramContainerTests.Menu(admin, "POP", "apmenu", "")
            Dim link As Match = Regex.Match(menu, "loadpg\('\.\./common/([^']*)','" & pgid & "'")
            Assert.True(link.Success, menu)
            Dim container As New SitePage("/common/" & link.Groups(1).Value & "?pgid=" & pgid, admin)
            Dim grid As Match = Regex.Match(container.Html, "name=""headgrid""[^>]*src=""\.\.([^""]*)""")
            Dim form As Match = Regex.Match(container.Html, "name=""headform""[^>]*src=""\.\.([^""]*)""")
            Assert.True(grid.Success And form.Success, container.Html)
            Return {WebUtility.HtmlDecode(grid.Groups(1).Value), WebUtility.HtmlDecode(form.Groups(1).Value)}
        End Function

        ' The form's New button: the same page with npg=newload.
        Private Function NewForm(ByVal form As String) As SitePage
            Dim parts() As String = form.Split("?"c)
            Return New SitePage(parts(0) & "?npg=newload&" & Regex.Replace(If(parts.Length > 1, parts(1), ""), "(^|&)npg=[^&]*", ""), admin)
        End Function

        ' The form that the list's link of key opens.
        Private Function Opened(ByVal list As String, ByVal key As String) As SitePage
            Dim href As Match = Regex.Match(New SitePage(list, admin).Html, "href='([^']*=" & key & "&[^']*)'|href=""([^""]*=" & key & ")""")
            Assert.True(href.Success, key)
            Return New SitePage("/POP/" & WebUtility.HtmlDecode(href.Groups(1).Value & href.Groups(2).Value), admin)
        End Function

        Private Sub SaveUser(ByVal form As SitePage, ByVal id As String, ByVal name As String, ByVal pwd As String)
            form.PostBack("empid", id, "empname", name, "userpwd", pwd, "TextValue", "", "btnhandle1$buttonclick", "upd")
        End Sub

        ' Users: two users are added with their passwords and log in with them; one is renamed and given
        ' another password, which takes the old one's place; both are deleted and can't log in.
        <Fact>
        Public Sub UsersAreAddedEditedAndDeletedFromTheMenu()
            Dim f() As String = Frames("pop010101")
            Dim ids() As String = {"usra" & run, "usrb" & run}
            For Each id As String In ids
                SaveUser(NewForm(f(1)), id, "name " & id, "pw" & id)
            Next
            For Each id As String In ids
                Assert.Contains(">" & id & "</a>", New SitePage(f(0), admin).Html)
                Assert.NotNull(Login(id, "pw" & id))
            Next
            Assert.Null(Login(ids(0), "wrong"))

            Dim edit As SitePage = Opened(f(0), ids(0))
            Assert.Contains("value=""name " & ids(0) & """", edit.Html)
            SaveUser(edit, ids(0), "renamed " & run, "new" & run)
            Assert.Contains("<td>renamed " & run & "</td>", New SitePage(f(0), admin).Html)
            Assert.NotNull(Login(ids(0), "new" & run))
            Assert.Null(Login(ids(0), "pw" & ids(0)))

            For Each id As String In ids
                Opened(f(0), id).PostBack("empid", id, "empname", "", "userpwd", "", "TextValue", "", "btnhandle1$buttonclick", "yes")
                Assert.DoesNotContain(">" & id & "</a>", New SitePage(f(0), admin).Html)
            Next
            Assert.Null(Login(ids(1), "pw" & ids(1)))
        End Sub

        ' Roles: a role added with a member gives the member the role's rights (aproleright; no page of
        ' the repository writes them, so the test gives them) in the menu, and only those; renamed, the
        ' role keeps its member; deleted, it takes its rights away from the member.
        <Fact>
        Public Sub RoleGivesItsMembersItsRightsInTheMenu()
            Dim member As String = "mbr" & run, role As String = "ROL" & run
            SaveUser(NewForm(Frames("pop010101")(1)), member, "member " & run, "pw" & run)
            Dim f() As String = Frames("pop010102")
            NewForm(f(1)).PostBack("RoleID", role, "RoleName", "role " & run, "TextValue", member, "btnhandle1$buttonclick", "upd")
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                For Each pgid As String In {"ACT010101", "por0303a"}
                    Dim cmd As IDbCommand = db.GetCommand()
                    cmd.Parameters.Clear()
                    For Each p() As String In {New String() {"@roleid", role}, New String() {"@pgid", pgid}}
                        Dim parameter As IDataParameter = db.GetParameter()
                        parameter.ParameterName = p(0)
                        parameter.Value = p(1)
                        cmd.Parameters.Add(parameter)
                    Next
                    db.ExecuteSQL("insert into aproleright (roleid, pgid, checking) values (@roleid, @pgid, '1')")
                Next
            Finally
                db.Dispose()
            End Try

            Dim cookies As CookieContainer = Login(member, "pw" & run)
            Dim desktop As String = New SitePage("/EIPFREE/Default.aspx", cookies).Html
            Assert.Equal("ACT;POR;", String.Join("", Regex.Matches(desktop, "id=""mod_(\w+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value & ";")))
            Assert.Equal("ACT010101;", Programs(cookies, "ACT"))
            Assert.Equal("por0303a;", Programs(cookies, "POR"))

            Dim edit As SitePage = Opened(f(0), role)
            Assert.Contains("<option value=""" & member & """>", edit.Html.Substring(edit.Html.IndexOf("id=""userid""")))
            edit.PostBack("RoleID", role, "RoleName", "renamed " & run, "TextValue", member, "btnhandle1$buttonclick", "upd")
            Assert.Contains("<td>renamed " & run & "</td>", New SitePage(f(0), admin).Html)
            Assert.Equal("por0303a;", Programs(cookies, "POR"))

            Opened(f(0), role).PostBack("RoleID", role, "RoleName", "", "TextValue", member, "btnhandle1$buttonclick", "yes")
            Assert.DoesNotContain(">" & role & "</a>", New SitePage(f(0), admin).Html)
            Assert.Equal("", Programs(cookies, "ACT") & Programs(cookies, "POR"))
            Assert.DoesNotContain("id=""mod_", New SitePage("/EIPFREE/Default.aspx", cookies).Html)
            Opened(Frames("pop010101")(0), member).PostBack("empid", member, "empname", "", "TextValue", "", "btnhandle1$buttonclick", "yes")
        End Sub

    End Class
End Namespace
