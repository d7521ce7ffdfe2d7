Imports Xunit

Namespace Toolbar
    ''' <summary>
    ''' The rights a toolbar is given decide which of its buttons render enabled.
    ''' </summary>
    Public Class ToolBarRightTests

        <Fact>
        Public Sub ButtonsRightWithoutInsertRightDisablesNewAndSave()
            ' query, insert, edit, delete, … (AccessWork)
            Dim html As String = ToolbarSite.Host.Run(GetType(RightsPage).AssemblyQualifiedName, "right=1011111111", Nothing)
            Assert.Contains("but-New-e.gif", html)
            Assert.Contains("but-Save-e.gif", html)
            Assert.DoesNotContain("'btn','Save'", html)

            html = ToolbarSite.Host.Run(GetType(RightsPage).AssemblyQualifiedName, "right=1111111111", Nothing)
            Assert.Contains("but-Save.gif", html)
            Assert.Contains("__doPostBack('btn','Save')", html)
        End Sub

    End Class
End Namespace
