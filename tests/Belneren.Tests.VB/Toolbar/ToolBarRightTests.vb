Imports System.Web
Imports Belneren.Tests.Grid
Imports Xunit

Namespace Toolbar
    ''' <summary>
    ''' The rights a toolbar is given decide which of its buttons render enabled.
    ''' </summary>
    <Collection("GridSite")>
    Public Class ToolBarRightTests

        Private Shared Function Render(ByVal right As String) As String
            Return HttpUtility.HtmlDecode(GridSite.Host.Request(GetType(RightsPage).AssemblyQualifiedName, "INC/rights.aspx?right=" & right, Nothing))
        End Function

        <Fact>
        Public Sub ButtonsRightWithoutInsertRightDisablesNewAndSave()
            ' AccessWork: query, insert, edit, delete, …
            Dim html As String = Render("1011111111")
            Assert.Contains("but-New-e.gif", html)
            Assert.Contains("but-Save-e.gif", html)
            Assert.DoesNotContain("__doPostBack('btn','Save')", html)

            html = Render("1111111111")
            Assert.Contains("but-Save.gif", html)
            Assert.Contains("__doPostBack('btn','Save')", html)
        End Sub

    End Class
End Namespace
