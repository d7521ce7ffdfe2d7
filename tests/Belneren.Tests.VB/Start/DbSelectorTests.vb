Imports Belneren.Web.DataAccess
Imports Xunit

Namespace Start
    Public Class DbSelectorTests

        ' With DatabaseType pgsql the provider made without a connect string runs its query on the
        ' site's PostgreSQL database and returns the rows (the seeded administrator). No test of its
        ' folder hosts the site, so it runs in a process where no hosted site has taken the configuration.
        <Fact>
        Public Sub GetDbClassRunsAQueryOnPostgreSQL()
            Assert.Equal(DbSelector.DBType.PgSql, DbSelector.DataBaseType)
            Dim provider As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Dim dt As DataTable = provider.GetDataTable("select userid, loginuser from apuser where userid='admin'")
                Assert.Equal(1, dt.Rows.Count)
                Assert.Equal("1", dt.Rows(0)("loginuser"))
            Finally
                provider.Disconnect()
                provider.Dispose()
            End Try
        End Sub

    End Class
End Namespace
