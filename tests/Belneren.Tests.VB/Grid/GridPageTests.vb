Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Imports Xunit

Namespace Grid
    ''' <summary>
    ''' A query grid page as the generated g pages are made (INC010104g): a query control, the grid
    ''' bound with BindGrid to SQL built from it, hpstr giving each row's link to its form and its
    ''' delete tick box, PageIndexChanged setting the page before BindGrid.
    ''' </summary>
    Public Class UserGridPage
        Inherits Page
        Protected form1 As New HtmlForm
        Protected compid As New iTextBox
        Protected QueryBtn As New Button
        Protected Grid1 As New iDataGrid

        ''' <summary>
        ''' PageSize 2 puts the three rows of the test company on two pages: a and b first, then c.
        ''' ShowCheckBox adds the delete tick box whose value the test reads.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            form1.ID = "form1"
            compid.ID = "compid"
            QueryBtn.ID = "QueryBtn"
            Grid1.ID = "Grid1"
            Grid1.PageSize = 2
            Grid1.ShowCheckBox = True
            Dim link As New iHyperLinkColumn
            ' Each row's link is hpstr put into the format string. For example, "userid=gxa"
            ' becomes "../POP/pop010101f.aspx?userid=gxa".
            link.DataNavigateUrlField = "hpstr"
            link.DataNavigateUrlFormatString = "../POP/pop010101f.aspx?{0}"
            link.DataTextField = "userid"
            Grid1.Columns.Add(link)
            Dim name As New iBoundColumn
            name.DataTextField = "uname"
            Grid1.Columns.Add(name)
            Controls.Add(form1)
            form1.Controls.Add(compid)
            form1.Controls.Add(QueryBtn)
            form1.Controls.Add(Grid1)
            ' The handlers are attached in OnInit, so the postback events raised after Load find
            ' them.
            AddHandler QueryBtn.Click, AddressOf QueryBtn_Click
            AddHandler Grid1.PageIndexChanged, AddressOf Grid1_PageIndexChanged
            MyBase.OnInit(e)
        End Sub

        Private Function GetSql() As String
            ' Single quotes in the typed company are doubled, so the value stays inside the SQL
            ' literal. hpstr is built in SQL with ||, and the rows are ordered by userid so the
            ' pages are stable.
            Return "select userid, uname, 'userid='||userid as hpstr from apuser where compid='" & compid.iValue.Replace("'", "''") & "' order by userid"
        End Function

        Private Sub QueryBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' A new query always starts at the first page.
            Grid1.CurrentPageIndex = 0
            Grid1.BindGrid(GetSql())
        End Sub

        Private Sub Grid1_PageIndexChanged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs)
            ' The new page index is set before BindGrid, so the rebind shows that page.
            Grid1.CurrentPageIndex = e.NewPageIndex
            Grid1.BindGrid(GetSql())
        End Sub
    End Class

    <Collection("GridSite")>
    Public Class GridPageTests
        <Fact>
        Public Sub GridListsTheRowsOfItsQueryControlPageByPageAndLinksEachToItsForm()
            Dim host As GridHost = GridSite.Host
            Dim comp As String = "g" & Guid.NewGuid().ToString("N").Substring(0, 8)
            For Each u As String In New String() {"a", "b", "c"}
                host.Execute("insert into apuser (userid, uname, compid) values ('" & comp & u & "','name " & u & "','" & comp & "')")
            Next
            ' This user's company is comp+"o", so the compid equality leaves it out even though
            ' its userid starts with comp.
            host.Execute("insert into apuser (userid, uname, compid) values ('" & comp & "x','other','" & comp & "o')")
            Try
                Dim page As String = GetType(UserGridPage).AssemblyQualifiedName
                ' The first GET binds nothing, so no row of the test company appears.
                Dim html As String = host.Request(page, "ACT/usergrid.aspx", Nothing)
                Assert.DoesNotContain(comp, html)

                ' After the query, page one holds users a and b; c is on page two and x is never
                ' listed.
                html = host.Request(page, "ACT/usergrid.aspx", GridSite.PostBack(html, "compid=" & comp & "&QueryBtn=Query"))
                Assert.Contains("pop010101f.aspx?userid=" & comp & "a", html)
                Assert.Contains("pop010101f.aspx?userid=" & comp & "b", html)
                ' The tick box value is the row's hpstr. Single quotes are turned into double ones
                ' before the check, so either quoting of the attributes passes.
                Assert.Contains("name=""delRecord"" value=""userid=" & comp & "a""", html.Replace("'", """"))
                Assert.DoesNotContain(comp & "c", html)
                Assert.DoesNotContain(comp & "x", html)

                ' The pager's next-page link posts back to the grid.
                Dim pager As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(HttpUtility.HtmlDecode(html), "__doPostBack\('([^']*)',''\)"">>")
                Assert.True(pager.Success, html)
                Dim target As String = pager.Groups(1).Value
                ' Posting that target with an empty argument raises PageIndexChanged. compid is
                ' posted again because GetSql reads it on every bind.
                html = host.Request(page, "ACT/usergrid.aspx", GridSite.PostBack(html, "compid=" & comp & "&__EVENTTARGET=" & HttpUtility.UrlEncode(target) & "&__EVENTARGUMENT="))
                Assert.Contains("pop010101f.aspx?userid=" & comp & "c", html)
                Assert.DoesNotContain("userid=" & comp & "a", html)
            Finally
                ' The like pattern also removes the comp+"x" user of the other company.
                host.Execute("delete from apuser where userid like '" & comp & "%'")
            End Try
        End Sub
    End Class
End Namespace
