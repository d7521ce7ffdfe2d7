Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Belneren.Web
Imports Belneren.Web.UI.WebControls
Imports Xunit

Namespace Grid
    ''' <summary>
    ''' A report page as the module report pages are made (INC010302a): criteria in InputTable, the
    ''' report linked to its toolbar on every request, the toolbar's clicks handed to the report.
    ''' </summary>
    Public Class UserReportPage
        Inherits Page
        Protected form1 As New HtmlForm
        Protected btn As New iReportToolBar
        Protected InputTable As New Table
        Protected compid As New iTextBox
        Protected iReport1 As New iReport

        ''' <summary>
        ''' Builds the control tree on every request before MyBase.OnInit, so the posted fields and
        ''' view state find the same IDs each time: the test posts compid and names btn as
        ''' __EVENTTARGET.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            form1.ID = "form1"
            btn.ID = "btn"
            InputTable.ID = "InputTable"
            compid.ID = "compid"
            iReport1.ID = "iReport1"
            Controls.Add(form1)
            form1.Controls.Add(btn)
            form1.Controls.Add(InputTable)
            Dim row As New TableRow
            Dim cell As New TableCell
            InputTable.Rows.Add(row)
            row.Cells.Add(cell)
            cell.Controls.Add(compid)
            form1.Controls.Add(iReport1)
            ' Added on every request because an event handler does not carry over between
            ' requests; the click is raised after Load, once LinkToolBar is set.
            AddHandler btn.ToolBarClick, AddressOf btn_ToolBarClick
            MyBase.OnInit(e)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            iReport1.LinkToolBar = btn
            ' Schema, container and condition are set only on the first GET, so the postbacks
            ' depend on the toolbar and report keeping these values across requests.
            If Not IsPostBack Then
                btn.DataSchema = "GRIDT01r"
                iReport1.DataContainer = "InputTable"
                iReport1.QueryCondition = "compid,"
            End If
        End Sub

        Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs)
            ' The test posts __EVENTARGUMENT values Query, Next and Export to reach these three
            ' cases; any other button does nothing here.
            Select Case btn.ButtonID
                Case iButtonID.Query
                    iReport1.QueryAction()
                Case iButtonID.ExportExcel
                    iReport1.ExportAction()
                Case iButtonID.NextPage
                    iReport1.toNextPage()
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' xUnit runs the tests of one collection one at a time, so they share the single GridSite.Host
    ''' without overlapping.
    ''' </summary>
    <Collection("GridSite")>
    Public Class ReportTests
        <Fact>
        Public Sub ReportShowsTheRowsOfItsQueryForTheCriteriaPageByPageAndExportsThem()
            Dim host As GridHost = GridSite.Host
            ' numonpage 2 with order by userid: the three matching rows give a and b on page one
            ' and c on page two.
            host.AddMetadata("apmodel", New String(,) {{"pgid", "GRIDT01"}, {"pid", "ACT"}, {"name", "User report"}})
            host.AddMetadata("apmodelg", New String(,) {{"gid", "GRIDT01r"}, {"pgid", "GRIDT01"}, {"numonpage", "2"},
                {"qryfilter", "select userid, uname from apuser where compid='@compid#r@' order by userid"}})
            ' "r" plus 8 hex digits makes a code unique to this run, so other rows never match the
            ' filter and the cleanup can delete by prefix.
            Dim comp As String = "r" & Guid.NewGuid().ToString("N").Substring(0, 8)
            For Each u As String In New String() {"a", "b", "c"}
                host.Execute("insert into apuser (userid, uname, compid) values ('" & comp & u & "','name " & u & "','" & comp & "')")
            Next
            ' This user is in the company comp & "o", so the filter must leave it out, but its
            ' userid still starts with comp, so the final delete removes it.
            host.Execute("insert into apuser (userid, uname, compid) values ('" & comp & "x','other','" & comp & "o')")
            Dim page As String = GetType(UserReportPage).AssemblyQualifiedName
            Try
                ' The first GET supplies the view state and event validation that each postback
                ' carries from the previous answer.
                Dim html As String = host.Request(page, "ACT/userreport.aspx", Nothing)
                html = host.Request(page, "ACT/userreport.aspx", GridSite.PostBack(html, "compid=" & comp & "&__EVENTTARGET=btn&__EVENTARGUMENT=Query"))
                Assert.Contains(comp & "a", html)
                Assert.Contains(comp & "b", html)
                Assert.DoesNotContain(comp & "c", html)
                Assert.DoesNotContain(comp & "x", html)

                html = host.Request(page, "ACT/userreport.aspx", GridSite.PostBack(html, "compid=" & comp & "&__EVENTTARGET=btn&__EVENTARGUMENT=Next"))
                Assert.Contains(comp & "c", html)
                Assert.DoesNotContain(comp & "a", html)

                html = host.Request(page, "ACT/userreport.aspx", GridSite.PostBack(html, "compid=" & comp & "&__EVENTTARGET=btn&__EVENTARGUMENT=Export"))
                ' The export answer names the file that exportwindow.aspx opens; it lies in
                ' common/tmp under Root, the folder GridSite.Host creates.
                Dim name As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(html, "exportwindow\.aspx\?name=([^']+)'")
                Assert.True(name.Success, html)
                Dim exported As String = File.ReadAllText(Path.Combine(GridSite.Root, "common", "tmp", name.Groups(1).Value))
                ' The export holds every matching row, not only the current page: a, b and c.
                For Each u As String In New String() {"a", "b", "c"}
                    Assert.Contains(comp & u, exported)
                Next
                Assert.DoesNotContain(comp & "x", exported)
            Finally
                host.Execute("delete from apuser where userid like '" & comp & "%'")
            End Try
        End Sub
    End Class
End Namespace
