Imports System.IO
Imports System.Configuration
Imports System.Reflection
Imports System.Collections.Specialized
Imports Belneren.Tests.Grid
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Gen
Imports Xunit

Namespace Gen019
    ''' <summary>
    ''' Runs the page generator in the hosted site as GenSource runs it behind its licence gate:
    ''' GeneratePage(pid, pgid, the program's codept, user) of GenerateCode (lang=vb) or
    ''' GenerateCodeCSharp (lang=cs), with ServerMapPath the site's root; the program is first defined
    ''' as the wizard defines it (an apmodel row and AddApmodeg's groups and key fields).
    ''' </summary>
    Public Class GeneratorPage
        Inherits System.Web.UI.Page

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim pgid As String = Request("pgid")
            If iXmlProvider.SelectSingleRecord("apmodel", pgid) Is Nothing Then
                iXmlProvider.AddRecord("apmodel", New Object() {pgid, "GT", "generated " & pgid, "", Request("codept"), "01", "", "1", "1"})
                Business.AddApmodeg.AddPgid("GT", pgid, Request("table"), "", "01", Request("codept"))
            End If
            ' UseLanguage is read from the settings for each group, as on the site.
            Dim settings As NameValueCollection = ConfigurationManager.AppSettings
            GetType(NameObjectCollectionBase).GetProperty("IsReadOnly", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(settings, False, Nothing)
            settings("UseLanguage") = Request("lang")
            If Request("lang") = "vb" Then
                Dim generator As New GenerateCode
                generator.ServerMapPath = Server.MapPath("~/")
                Response.Write(generator.GeneratePage("GT", pgid, ModularService.GetPageType(pgid), Belneren.Web.Business.Business.Userid))
            Else
                Dim generator As New GenerateCodeCSharp
                generator.ServerMapPath = Server.MapPath("~/")
                Response.Write(generator.GeneratePage("GT", pgid, ModularService.GetPageType(pgid), Belneren.Web.Business.Business.Userid))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' GeneratorPage on a program whose head grid also has a query box: othername, a text box
    ''' queried with like (codeft 01, codeqr 08), added as gen01modelg adds a picked field. The request
    ''' may give it another codeqr and fieldtype, or hide it (isdisplayqr 0) with a default codedf/definedf.
    ''' </summary>
    Public Class GeneratorQueryPage
        Inherits GeneratorPage

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim pgid As String = Request("pgid")
            If iXmlProvider.SelectSingleRecord("apmodel", pgid) Is Nothing Then
                iXmlProvider.AddRecord("apmodel", New Object() {pgid, "GT", "generated " & pgid, "", Request("codept"), "01", "", "1", "1"})
                Business.AddApmodeg.AddPgid("GT", pgid, Request("table"), "", "01", Request("codept"))
                Business.AddApmodeg.apfieldSaveSel("GT", pgid, pgid & "g", Request("table"), New String() {"othername"}, "0")
                Dim field As System.Data.DataRow = iXmlProvider.SelectSingleRecord("apfield", New Object() {"othername", pgid & "g"})
                field("isquery") = "1" : field("isdisplayqr") = If(Request("isdisplayqr"), "1") : field("codeft") = "01" : field("codeqr") = If(Request("codeqr"), "08")
                If Request("codedf") IsNot Nothing Then field("codedf") = Request("codedf") : field("definedf") = Request("definedf")
                If Request("fieldtype") IsNot Nothing Then field("fieldtype") = Request("fieldtype")
            End If
            MyBase.OnLoad(e)
        End Sub
    End Class

    ''' <summary>
    ''' GeneratorPage on a codept 17 program whose head and body are both of the table: the head
    ''' form also shows othername (varchar 100) after the keys (varchar 20).
    ''' </summary>
    Public Class GeneratorHeadBodyPage
        Inherits GeneratorPage

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim pgid As String = Request("pgid")
            If iXmlProvider.SelectSingleRecord("apmodel", pgid) Is Nothing Then
                iXmlProvider.AddRecord("apmodel", New Object() {pgid, "GT", "generated " & pgid, "", Request("codept"), "01", "", "1", "1"})
                Business.AddApmodeg.AddPgid("GT", pgid, Request("table"), Request("table"), "01", Request("codept"))
                Business.AddApmodeg.apfieldSaveSel("GT", pgid, pgid & "f", Request("table"), New String() {"othername"}, "0")
            End If
            MyBase.OnLoad(e)
        End Sub
    End Class

    ''' <summary>
    ''' The page generator (019 GenerateCode, GenerateCodeCSharp) on a codept 01 program of table
    ''' apcodeb: the form and grid pages of its groups &lt;pgid&gt;f and &lt;pgid&gt;g, written into
    ''' the test's own copy of the site (GT/), whose gen/VBM and gen/CSM hold the templates.
    ''' </summary>
    Public Class GeneratorTests

        Private Shared Function Generate(ByVal lang As String, ByVal pgid As String, ByVal codept As String, ByVal table As String) As String
            Return GridSite.Host.Request(GetType(GeneratorPage).AssemblyQualifiedName, "gen/GenSource.aspx?lang=" & lang & "&pgid=" & pgid & "&codept=" & codept & "&table=" & table, Nothing)
        End Function

        Private Shared Function Generated(ByVal name As String) As String
            Return File.ReadAllText(Path.Combine(GridSite.Root, "GT", name))
        End Function

        <Theory>
        <InlineData("vb", ".aspx.vb", ".aspx.designer.vb")>
        <InlineData("cs", ".aspx.cs", ".aspx.designer.cs")>
        Public Sub GeneratePageWritesTheFormAndGridPagesOfAProgram(ByVal lang As String, ByVal code As String, ByVal designer As String)
            Dim pgid As String = "GT" & lang
            Dim message As String = Generate(lang, pgid, "01", "apcodeb")
            Assert.DoesNotContain("EXCEPTION", message)
            Assert.DoesNotContain("有錯誤產生", message)
            For Each gid As String In New String() {pgid & "f", pgid & "g"}
                Assert.Contains("產生(" & gid & ".aspx", message)
                Assert.Contains(gid, Generated(gid & ".aspx"))
                Assert.Matches("id=[""']code[""']", Generated(gid & ".aspx"))
                Assert.Contains("""" & gid & """", Generated(gid & code))
                Assert.Matches("\bcode\b", Generated(gid & designer))
                Assert.Matches("\botherid\b", Generated(gid & designer))
            Next
            ' The grid page reads its rows from the program's table, in PostgreSQL's syntax.
            Assert.Contains("from apcodeb", Generated(pgid & "g" & code))
            Assert.Contains("'&otherid='||apcodeb.otherid", Generated(pgid & "g" & code))
        End Sub

        ' The VB grid page's query on PostgreSQL with its query box left empty: the condition
        ' becomes 1=1, so the SQL does not end in a bare Where.
        <Fact>
        Public Sub GeneratedVbGridPageQueriesWithAnEmptyQueryBox()
            Dim pgid As String = "GTq"
            Dim message As String = GridSite.Host.Request(GetType(GeneratorQueryPage).AssemblyQualifiedName, "gen/GenSource.aspx?lang=vb&pgid=" & pgid & "&codept=01&table=apcodeb", Nothing)
            Assert.Contains("產生(" & pgid & "g.aspx", message)
            Dim code As String = Generated(pgid & "g.aspx.vb")
            Assert.Contains("apcodeb.othername like '%", code)
            Assert.Matches("(?s)Else\s+Wherecondition=""1=1""\s+End if\s+SqlStr =""[^\r\n]* Where "" \+Wherecondition", code)
        End Sub

        ' The grid page's query takes the typed value as an SQL text, its quotes doubled, so that a
        ' value with an apostrophe (O'Brien) is still one text.
        <Theory>
        <InlineData("cs", "GTqc", ".aspx.cs", "apcodeb.othername like '%"" + othername.iValue.Replace(""'"", ""''"") + ""%'")>
        <InlineData("vb", "GTqv", ".aspx.vb", "apcodeb.othername like '%"" & Replace(othername.iValue, ""'"", ""''"") & ""%'")>
        Public Sub GeneratedGridPageQuotesTheQueryValue(ByVal lang As String, ByVal pgid As String, ByVal code As String, ByVal condition As String)
            Dim message As String = GridSite.Host.Request(GetType(GeneratorQueryPage).AssemblyQualifiedName, "gen/GenSource.aspx?lang=" & lang & "&pgid=" & pgid & "&codept=01&table=apcodeb", Nothing)
            Assert.Contains("產生(" & pgid & "g.aspx", message)
            Assert.Contains(condition, Generated(pgid & "g" & code))
        End Sub

        ' The grid page gives its hidden query field its default (this month 04, today 03) before
        ' the hidden condition reads the field's value.
        <Theory>
        <InlineData("cs", "GThc", ".aspx.cs", "04", "thisMonth")>
        <InlineData("vb", "GThv", ".aspx.vb", "04", "thisMonth")>
        <InlineData("vb", "GTtv", ".aspx.vb", "03", "Today")>
        Public Sub GeneratedGridPageGivesTheHiddenQueryFieldItsDefault(ByVal lang As String, ByVal pgid As String, ByVal code As String, ByVal codedf As String, ByVal dateFunction As String)
            Dim message As String = GridSite.Host.Request(GetType(GeneratorQueryPage).AssemblyQualifiedName, "gen/GenSource.aspx?lang=" & lang & "&pgid=" & pgid & "&codept=01&table=apcodeb&isdisplayqr=0&codeqr=01&codedf=" & codedf & "&definedf=", Nothing)
            Assert.Contains("產生(" & pgid & "g.aspx", message)
            Assert.Matches("othername\.iValue =\w+\." & dateFunction & "\(\);?\s+HideCondition\+=", Generated(pgid & "g" & code))
        End Sub

        ' A hidden query field whose default comes from an SQL query reads it through the site's
        ' provider, in code that compiles.
        <Theory>
        <InlineData("cs", "GTdc", ".aspx.cs", "othername\.iValue = Convert\.ToString\(othernameReader\[0\]\);\s+\}\s+othernameReader\.Close\(\);\s+othernameDB\.Disconnect\(\);")>
        <InlineData("vb", "GTdv", ".aspx.vb", "Dim othernameDB as DataAccess\.BaseDataProvider=dbSelector\.GetDbClass\(\)\s+othernameDefineSQL = ""select max\(code\) from apcodeb""\s+Dim othernameReader as IDataReader=")>
        Public Sub GeneratedGridPageReadsTheHiddenFieldsSqlDefault(ByVal lang As String, ByVal pgid As String, ByVal code As String, ByVal reading As String)
            Dim message As String = GridSite.Host.Request(GetType(GeneratorQueryPage).AssemblyQualifiedName, "gen/GenSource.aspx?lang=" & lang & "&pgid=" & pgid & "&codept=01&table=apcodeb&isdisplayqr=0&codeqr=01&codedf=ds&definedf=select%20max(code)%20from%20apcodeb", Nothing)
            Assert.Contains("產生(" & pgid & "g.aspx", message)
            Assert.Matches(reading, Generated(pgid & "g" & code))
        End Sub

        ' A number queried from-to gets its second box declared as a numeric box, as the first.
        <Theory>
        <InlineData("cs", "GTrc", ".aspx.designer.cs", "iTextBoxNumeric endothername;")>
        <InlineData("vb", "GTrv", ".aspx.designer.vb", "endothername  As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric")>
        Public Sub GeneratedDesignerDeclaresTheRangeEndOfANumber(ByVal lang As String, ByVal pgid As String, ByVal designer As String, ByVal declaration As String)
            Dim message As String = GridSite.Host.Request(GetType(GeneratorQueryPage).AssemblyQualifiedName, "gen/GenSource.aspx?lang=" & lang & "&pgid=" & pgid & "&codept=01&table=apcodeb&codeqr=02&fieldtype=numeric", Nothing)
            Assert.Contains("產生(" & pgid & "g.aspx", message)
            Assert.Contains(declaration, Generated(pgid & "g" & designer))
        End Sub

        ' The body's edit boxes in the head form's hidden panel take their own columns' lengths.
        <Fact>
        Public Sub GeneratedHeadFormGivesTheBodyBoxesTheirOwnLength()
            Dim pgid As String = "GTb"
            Dim message As String = GridSite.Host.Request(GetType(GeneratorHeadBodyPage).AssemblyQualifiedName, "gen/GenSource.aspx?lang=vb&pgid=" & pgid & "&codept=17&table=apcodeb", Nothing)
            Assert.Contains("產生(" & pgid & "f.aspx", message)
            Assert.Matches("id=""code_GridViewEdit""[^>]*MaxLength='20'", Generated(pgid & "f.aspx"))
        End Sub

        ' GenSource is gated on the site: unlicensed, its query and execute buttons and its process
        ' list are disabled, so no page can be generated from it.
        <Fact>
        Public Sub GenSourceIsLockedOnAnUnlicensedSite()
            Dim html As String = New SitePage("/gen/GenSource.aspx", ProgramContainerTests.LoggedIn()).Html
            Assert.Matches("<td disabled=""disabled""[^>]*><img [^>]*id=""btn_Execute""", html)
            Assert.Matches("<td disabled=""disabled""[^>]*><img [^>]*id=""btn_Query""", html)
            Assert.Matches("<select name=""pid""[^>]*disabled=""disabled""", html)
        End Sub

    End Class
End Namespace
