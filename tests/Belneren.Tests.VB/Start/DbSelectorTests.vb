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

        ' The provider's adapter, once made for a command of the caller's own, runs a later text
        ' query and not that command again.
        <Fact>
        Public Sub TextQueryAfterACallersCommandRunsTheNewText()
            Dim provider As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Dim own As IDbCommand = provider.GetConnection.CreateCommand()
                own.CommandText = "select 1 as n"
                provider.GetDataAdapter(own)
                Assert.Equal(2, CInt(provider.GetDataTable("select 2 as n").Rows(0)("n")))
            Finally
                provider.Disconnect()
                provider.Dispose()
            End Try
        End Sub

        ' The data process saves a data table whose columns are typed (an integer) and whose cells
        ' may be empty (NULL), as a table read from the database is.
        <Fact>
        Public Sub SaveDataTableWritesTypedAndNullCells()
            Dim provider As BaseDataProvider = DbSelector.GetDbClass()
            provider.ExecuteSQL("create table if not exists t017_save (id int primary key, qty int, note varchar(20))")
            Try
                Dim dt As New DataTable("t017_save")
                dt.Columns.Add("id", GetType(Integer))
                dt.Columns.Add("qty", GetType(Integer))
                dt.Columns.Add("note", GetType(String))
                dt.Rows.Add(1, 5, DBNull.Value)
                DbSelector.GetDbProcess().DB_SaveDataTable(dt)
                Assert.Equal("5|", CStr(provider.ExecuteScalar("select qty||'|'||coalesce(note,'') from t017_save where id=1")))
            Finally
                provider.ExecuteSQL("drop table t017_save")
                provider.Dispose()
            End Try
        End Sub

    End Class
End Namespace
