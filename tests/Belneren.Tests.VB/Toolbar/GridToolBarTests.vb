Imports System.Web
Imports Xunit

Namespace Toolbar
    ''' <summary>
    ''' A master grid toolbar on INC010106g's page: Delete removes the ticked rows (delRecord, the
    ''' hpstr keys of the grid's tick boxes) and rebinds the grid with the page's query.
    ''' </summary>
    Public Class GridToolBarTests

        <Fact>
        Public Sub DeleteRemovesTheTickedRows()
            Dim site As ToolbarWorker = ToolbarSite.Host
            Dim pageType As String = GetType(GridPage).AssemblyQualifiedName
            Dim prefix As String = "G" & Guid.NewGuid().ToString("N").Substring(0, 6)
            For Each hid As String In New String() {prefix & "A", prefix & "B", prefix & "C"}
                site.Scalar("insert into incrpth(compid, hid) values ('01', '" & hid & "')")
            Next

            Dim html As String = site.Run(pageType, "prefix=" & prefix, Nothing)
            Dim ticked As String = "compid=01&hid=" & prefix & "A,compid=01&hid=" & prefix & "C"
            html = site.Run(pageType, "prefix=" & prefix, "__EVENTTARGET=btn&__EVENTARGUMENT=Del&__VIEWSTATE=" & _
                HttpUtility.UrlEncode(ToolbarSite.Hidden(html, "__VIEWSTATE")) & "&delRecord=" & HttpUtility.UrlEncode(ticked))

            Assert.Equal(prefix & "B", site.Scalar("select string_agg(hid, ',') from incrpth where hid like '" & prefix & "%'"))
            Assert.Contains(prefix & "B", html)
            Assert.DoesNotContain(prefix & "A<", html)
        End Sub

    End Class
End Namespace
