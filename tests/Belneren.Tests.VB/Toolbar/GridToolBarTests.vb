Imports System.Web
Imports Belneren.Tests.Grid
Imports Xunit

Namespace Toolbar
    ''' <summary>
    ''' A master grid toolbar: Delete removes the ticked rows (delRecord, the hpstr keys of the
    ''' grid's tick boxes) and rebinds the grid with the page's query.
    ''' </summary>
    <Collection("GridSite")>
    Public Class GridToolBarTests

        <Fact>
        Public Sub DeleteRemovesTheTickedRows()
            Dim host As GridHost = ToolbarProgram.Host()
            Dim pageType As String = GetType(GridPage).AssemblyQualifiedName
            ' The random six-character prefix keeps this run's rows apart from others in comp, so
            ' the checks and cleanup only touch them.
            Dim prefix As String = "G" & Guid.NewGuid().ToString("N").Substring(0, 6)
            Dim url As String = "ACT/TBT01g.aspx?prefix=" & prefix
            Try
                For Each c As String In New String() {"A", "B", "C"}
                    host.Execute("insert into comp(compid, shortname) values ('" & prefix & c & "', 'company " & c & "')")
                Next

                ' The first request renders the page whose form fields PostBack then reuses.
                Dim html As String = host.Request(pageType, url, Nothing)
                ' The keys use the grid's hpstr form 'compid=' plus the id, naming rows A and C
                ' but not B.
                Dim ticked As String = "compid=" & prefix & "A,compid=" & prefix & "C"
                ' Posting btn as event target with the keys in delRecord raises the toolbar click
                ' that deletes and rebinds.
                html = host.Request(pageType, url, GridSite.PostBack(html, "__EVENTTARGET=btn&__EVENTARGUMENT=Del&delRecord=" & HttpUtility.UrlEncode(ticked)))

                Assert.Equal(prefix & "B", host.Scalar("select string_agg(compid, ',') from comp where compid like '" & prefix & "%'"))
                Assert.Contains(prefix & "B", html)
                ' The trailing "<" matches A only as a grid cell's text.
                Assert.DoesNotContain(prefix & "A<", html)
            Finally
                ' This runs even when an assertion fails, removing every row with this run's
                ' prefix.
                host.Execute("delete from comp where compid like '" & prefix & "%'")
            End Try
        End Sub

    End Class
End Namespace
