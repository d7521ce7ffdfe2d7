Imports System.Web
Imports Xunit

Namespace Toolbar
    ''' <summary>
    ''' A master form toolbar on INC010106f's page (table incrpth) on PostgreSQL: Save on a newload
    ''' page inserts, the page reloads the record by its keys, Delete removes it and goes back to
    ''' newload. Requests run as the browser sends them: the toolbar's __doPostBack(btn, Tag).
    ''' </summary>
    Public Class FormToolBarTests

        Private Shared ReadOnly PageType As String = GetType(FormPage).AssemblyQualifiedName

        Private Shared Function PostBack(ByVal html As String, ByVal tag As String, ByVal fields As String) As String
            Return "__EVENTTARGET=btn&__EVENTARGUMENT=" & tag & _
                "&__VIEWSTATE=" & HttpUtility.UrlEncode(ToolbarSite.Hidden(html, "__VIEWSTATE")) & "&" & fields
        End Function

        <Fact>
        Public Sub SaveNewRecordReloadItAndDeleteIt()
            Dim site As ToolbarWorker = ToolbarSite.Host
            Dim hid As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim row As String = " from incrpth where compid='01' and hid='" & hid & "'"

            Dim html As String = site.Run(PageType, "npg=newload&compid=01", Nothing)
            Assert.Contains("value=""01""", html)      ' query-string value pasted into its control
            html = site.Run(PageType, "npg=newload&compid=01", PostBack(html, "Save", "compid=01&hid=" & hid & "&pagesize=A4&memo1=first"))
            Assert.Equal("first", site.Scalar("select memo1" & row))

            html = site.Run(PageType, "compid=01&hid=" & hid, Nothing)
            Assert.Contains("value=""first""", html)
            Assert.Contains("value=""A4""", html)

            html = site.Run(PageType, "compid=01&hid=" & hid, PostBack(html, "Del", "compid=01&hid=" & hid & "&pagesize=A4&memo1=first"))
            Assert.Equal("0", site.Scalar("select count(*)" & row))
            Assert.Contains("npg=newload", html.Split(ChrW(10))(0))
        End Sub

    End Class
End Namespace
