Imports System.Configuration
Imports System.IO
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports Xunit

Namespace Business011
    ''' <summary>
    ''' The rights SQL of the menus (011 Business) on PostgreSQL, run on the site's database with its
    ''' seed: admin has no rows of its own in apuserright and holds pop010101/pop010102 through the
    ''' role ADMIN.
    ''' </summary>
    Public Class MenuRightsSqlTests

        Private Shared Function PgIds(ByVal sql As String) As List(Of String)
            Dim db As BaseDataProvider = DbSelector.GetDbClass(ConfigurationManager.AppSettings("ConnectString"))
            Try
                Dim ids As New List(Of String)
                For Each row As DataRow In db.GetDataTable(sql).Rows
                    ids.Add(CStr(row("pgid")))
                Next
                Return ids
            Finally
                db.Disconnect()
                db.Dispose()
            End Try
        End Function

        ' The module bar: the programs a user holds directly or through a role (it was "" for pgsql).
        <Fact>
        Public Sub SysMenuSqlGivesTheProgramsOfTheUsersRoles()
            Dim ids As List(Of String) = PgIds(Business.getSysMenuSql("admin"))
            Assert.Contains("pop010101", ids)
            Assert.Contains("pop010102", ids)
            Assert.Empty(PgIds(Business.getSysMenuSql("nobody")))
        End Sub

        ' A module's programs: of the candidates only those the user holds stay.
        <Fact>
        Public Sub SubMenuSqlKeepsOnlyTheGrantedCandidates()
            Dim ids As List(Of String) = PgIds(Business.getSubMenuSql("'pop010101','notgranted01'", "admin"))
            Assert.Equal(New String() {"pop010101"}, ids.ToArray())
        End Sub

        ' Formats SQL in an application domain whose settings also give UserCompField (compid).
        Public Class CompanyFilter
            Inherits MarshalByRefObject

            Public Function FormatSql(ByVal sql As String) As String
                Return AccessDbSelector.FormatSql(sql)
            End Function
        End Class

        ' With UserCompField set, only the query's where clause gets the company filter: a column and
        ' a literal that hold the letters "where" stay as they are.
        <Fact>
        Public Sub CompanyFilterLeavesWhereInNamesAndLiteralsAlone()
            Dim config As String = Path.GetTempFileName()
            File.WriteAllText(config, File.ReadAllText(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile).Replace("<appSettings>", "<appSettings><add key=""UserCompField"" value=""compid"" />"))
            Dim domain As AppDomain = AppDomain.CreateDomain("compfield", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = config})
            Try
                Dim filter As CompanyFilter = CType(domain.CreateInstanceAndUnwrap(GetType(CompanyFilter).Assembly.FullName, GetType(CompanyFilter).FullName), CompanyFilter)
                Dim ids As List(Of String) = PgIds(filter.FormatSql("select pgid from (select 'nowhere' as pgid, '' as compid, 1 as elsewhere) v where elsewhere = 1 and pgid = 'nowhere'"))
                Assert.Equal(New String() {"nowhere"}, ids.ToArray())
            Finally
                AppDomain.Unload(domain)
                File.Delete(config)
            End Try
        End Sub

    End Class
End Namespace
