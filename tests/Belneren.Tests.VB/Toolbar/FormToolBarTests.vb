Imports Belneren.Tests.Grid
Imports Xunit

Namespace Toolbar
    ''' <summary>
    ''' A master form toolbar on PostgreSQL: Save on a newload page inserts, the page reloads the
    ''' record by its key, Delete removes it and goes back to newload. Requests are what the browser
    ''' sends: the toolbar's __doPostBack(btn, Tag).
    ''' </summary>
    <Collection("GridSite")>
    Public Class FormToolBarTests

        Private Shared ReadOnly PageType As String = GetType(FormPage).AssemblyQualifiedName

        Private Shared Function Click(ByVal html As String, ByVal tag As String, ByVal fields As String) As String
            Return GridSite.PostBack(html, "__EVENTTARGET=btn&__EVENTARGUMENT=" & tag & "&" & fields)
        End Function

        <Fact>
        Public Sub SaveNewRecordReloadItAndDeleteIt()
            Dim host As GridHost = ToolbarProgram.Host()
            Dim comp As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim row As String = " from comp where compid='" & comp & "'"
            Dim fields As String = "compid=" & comp & "&shortname=short&longname=first"
            Try
                Dim html As String = host.Request(PageType, "ACT/TBT01f.aspx?npg=newload&compid=" & comp, Nothing)
                Assert.Contains("value=""" & comp & """", html)      ' the query-string value pasted into its control
                html = host.Request(PageType, "ACT/TBT01f.aspx?npg=newload&compid=" & comp, Click(html, "Save", fields))
                Assert.Equal("first", host.Scalar("select longname" & row))

                html = host.Request(PageType, "ACT/TBT01f.aspx?compid=" & comp, Nothing)
                Assert.Contains("value=""first""", html)
                Assert.Contains("value=""short""", html)

                html = host.Request(PageType, "ACT/TBT01f.aspx?compid=" & comp, Click(html, "Del", fields))
                Assert.Equal("0", host.Scalar("select count(*)" & row))
                Assert.Contains("TBT01f.aspx?npg=newload", html)
            Finally
                host.Execute("delete" & row)
            End Try
        End Sub

        ' A page without a ToolBarClick handler saves through the toolbar itself; a second new
        ' record with the same key shows the database's refusal and leaves the page in Add mode.
        <Fact>
        Public Sub WithoutHandlerSaveInsertsAndADuplicateKeyShowsTheError()
            Dim host As GridHost = ToolbarProgram.Host()
            Dim page As String = GetType(FormPageWithoutHandler).AssemblyQualifiedName
            Dim comp As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim url As String = "ACT/TBT01f.aspx?npg=newload"
            Dim fields As String = "compid=" & comp & "&shortname=short&longname=first"
            Try
                Dim html As String = host.Request(page, url, Nothing)
                host.Request(page, url, Click(html, "Save", fields))
                Assert.Equal("1", host.Scalar("select count(*) from comp where compid='" & comp & "'"))

                html = host.Request(page, url, Nothing)
                html = host.Request(page, url, Click(html, "Save", fields.Replace("first", "second")))
                Assert.Equal("first", host.Scalar("select longname from comp where compid='" & comp & "'"))
                Assert.Matches("id=""btn_Message""[^>]*>[^<]+<", html)
                Assert.Contains("but-Save.gif", html)           ' still Add mode: Save stays enabled
                Assert.Contains("but-Del-e.gif", html)
            Finally
                host.Execute("delete from comp where compid='" & comp & "'")
            End Try
        End Sub

    End Class
End Namespace
