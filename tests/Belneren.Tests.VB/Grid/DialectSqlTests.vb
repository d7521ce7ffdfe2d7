Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.Security
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Xunit

Namespace Grid
    ''' <summary>
    ''' Runs in an application domain of the test site (GridSite.Root, whose web.config says pgsql): the
    ''' SQL text that one of 021's other database dialects builds for a group, for admin logged in.
    ''' </summary>
    Public Class DialectHost
        Inherits MarshalByRefObject

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        Private _Ticket As FormsAuthenticationTicket

        Private Sub LoggedIn()
            Dim ctx As New HttpContext(New FormWorkerRequest("EIPFREE/Login.aspx", Nothing, New StringWriter))
            HttpContext.Current = ctx
            If _Ticket Is Nothing AndAlso Belneren.Web.Business.LoginUser.Login("admin", "admin", "zh-tw", False) Then
                _Ticket = FormsAuthentication.Decrypt(ctx.Response.Cookies(FormsAuthentication.FormsCookieName).Value)
            End If
            ctx.User = New System.Security.Principal.GenericPrincipal(New FormsIdentity(_Ticket), New String() {})
        End Sub

        Public Function GridSql(ByVal dialect As String, ByVal gid As String) As String
            LoggedIn()
            Try
                Return CType(Activator.CreateInstance(Type.GetType(dialect, True)), iProvider).GenerateGridSQL(gid)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        Public Function TreeSql(ByVal dialect As String, ByVal gid As String) As String
            Dim f As iProvider = CType(Activator.CreateInstance(Type.GetType(dialect, True)), iProvider)
            f.Gid = gid
            Return f.GetTreeViewSql()
        End Function

        ''' <summary>
        ''' The grid (or tree) SQL of SAMPLEg while one field's metadata has the given values (in this
        ''' domain's store, put back after), searched with the given query string.
        ''' </summary>
        Public Function SqlWith(ByVal dialect As String, ByVal tree As Boolean, ByVal fid As String, ByVal values As String(,), ByVal query As String) As String
            Dim row As DataRow = iXmlProvider.SelectRecordsRunTime("apfield", "SAMPLE", "gid='SAMPLEg' and fid='" & fid & "'")(0)
            Dim saved As Object() = row.ItemArray
            LoggedIn()
            Try
                For i As Integer = 0 To values.GetUpperBound(0)
                    row(values(i, 0)) = values(i, 1)
                Next
                Dim f As iProvider = CType(Activator.CreateInstance(Type.GetType(dialect, True)), iProvider)
                f.RequestValue = HttpUtility.ParseQueryString(query)
                If Not tree Then Return f.GenerateGridSQL("SAMPLEg")
                f.Gid = "SAMPLEg"
                Return f.GetTreeViewSql()
            Finally
                row.ItemArray = saved
                HttpContext.Current = Nothing
            End Try
        End Function
    End Class

    ''' <summary>
    ''' The SQL text 021's MySQL and AS400 dialects build for SAMPLE's grid group (SAMPLEg: code, the key,
    ''' ordered; name; qty, numeric; all displayed and printed), from the store's metadata and the sample
    ''' table's schema read on PostgreSQL. Only the text is checked: no MySQL or AS400 server runs here.
    ''' </summary>
    <Collection("GridSite")>
    Public Class DialectSqlTests
        Private Shared _Host As DialectHost

        Private Shared Function Host() As DialectHost
            If _Host Is Nothing Then
                Dim site As GridHost = GridSite.Host
                _Host = CType(ApplicationHost.CreateApplicationHost(GetType(DialectHost), "/", GridSite.Root), DialectHost)
            End If
            Return _Host
        End Function

        <Fact>
        Public Sub MySqlGridSelectListHasNoEmptyItem()
            Assert.DoesNotMatch(",\s*,", Host().GridSql(GetType(iMySqlHdb).AssemblyQualifiedName, "SAMPLEg"))
        End Sub

        <Fact>
        Public Sub MySqlTreeIsOrderedByTheMarkedColumn()
            Assert.Contains(" order by sample.code asc", Host().TreeSql(GetType(iMySqlHdb).AssemblyQualifiedName, "SAMPLEg"))
        End Sub

        <Fact>
        Public Sub As400GridSelectListSeparatesEveryItem()
            Dim sql As String = Host().GridSql(GetType(iAs400Hdb).AssemblyQualifiedName, "SAMPLEg")
            Assert.Contains("sample.*,sample.code", sql)
            Assert.DoesNotMatch(",\s*,", sql)
        End Sub

        <Fact>
        Public Sub As400TreeTakesIfnullForANumericField()
            Assert.Contains("CAST(IFNULL(sample.qty,0) as char)", Host().TreeSql(GetType(iAs400Hdb).AssemblyQualifiedName, "SAMPLEg"))
        End Sub

        Private Shared ReadOnly Aliased As String(,) = {{"extbname", "sample s2"}, {"datatextl", "name"}, {"joinconditions", "left join sample s2 on s2.code=sample.code"}, {"isorder", "1"}}

        ' The grid (False) and the tree (True) order an aliased look-up field by its alias.
        <Theory>
        <InlineData(False)>
        <InlineData(True)>
        Public Sub OracleOrdersAnAliasedLookUpByItsAlias(ByVal tree As Boolean)
            Assert.Contains(",s2.name asc", Host().SqlWith(GetType(iOracleHdb).AssemblyQualifiedName, tree, "name", Aliased, ""))
        End Sub

        <Theory>
        <InlineData("iAs400Hdb", "qty", "02")>
        <InlineData("iAs400Hdb", "qty", "03")>
        <InlineData("iAs400Hdb", "qty", "04")>
        <InlineData("iAs400Hdb", "name", "04")>
        <InlineData("iOracleHdb", "qty", "02")>
        <InlineData("iOracleHdb", "qty", "04")>
        <InlineData("iOracleHdb", "name", "02")>
        <InlineData("iOracleHdb", "name", "04")>
        <InlineData("iMySqlHdb", "qty", "03")>
        <InlineData("iMySqlHdb", "name", "04")>
        Public Sub TreeLeavesOutAnEmptySearchBound(ByVal dialect As String, ByVal fid As String, ByVal codeqr As String)
            Dim sql As String = Host().SqlWith(GetType(iProvider).AssemblyQualifiedName.Replace("iProvider", dialect), True, fid, New String(,) {{"isquery", "1"}, {"codeqr", codeqr}}, "code=&name=&endname=&qty=&endqty=")
            Assert.DoesNotMatch("sample\." & fid & "\s*(<=|>=|between)", sql)
        End Sub

    End Class
End Namespace
