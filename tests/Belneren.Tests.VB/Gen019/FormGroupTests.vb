Imports Xunit
Imports Belneren.Tests.LIC

Namespace Gen019
    ' A form group that AddApmodeg made has no numonpage: the designer (gen01modelg) shows its "fields per
    ' row" box empty and, saved as the page posts it, the group stores "". The program's form, opened from
    ' its menu through its container, still shows the group's fields.
    Public Class FormGroupTests

        <Fact>
        Public Sub FormGroupSavedWithEmptyFieldsPerRowShowsItsFields()
            Dim d As New Designer
            Dim pgid As String = d.Program("01")
            Dim group As SitePage = d.Open("/gen/gen01modelg.aspx?pgid=" & pgid & "&pig=" & d.Run & "&gid=" & pgid & "f")
            Assert.Equal("", BrowserForm.Value(group.Html, "numonpage"))
            BrowserForm.Submit(group, "__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "selectedValue", "shortname")
            Assert.Equal("儲存成功!", Designer.Alert(group.Html))
            Assert.Contains("loadpg('../common/pghandle1.aspx','" & pgid & "'", d.Menu(d.Run))
            Assert.Contains("src=""headform.aspx?gid=" & pgid & "f&amp;npg=newload""", d.Open("/common/pghandle1.aspx?pgid=" & pgid).Html)
            Assert.Matches("<input [^>]*name=""shortname""", d.Open("/common/headform.aspx?gid=" & pgid & "f&npg=newload").Html)
        End Sub

    End Class
End Namespace
