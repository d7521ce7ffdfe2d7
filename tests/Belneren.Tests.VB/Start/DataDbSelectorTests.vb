Imports Xunit

Namespace Start
    ' 017's older data layer (Belneren.Web.Data) on DatabaseType=pgsql, as 024's toolbar (btncuber.SelectStr)
    ' and the other old callers use it: Data.DbSelector gives the PostgreSQL iMdb.
    Public Class DataDbSelectorTests

        <Fact>
        Public Sub OldDbSelectorRunsQueriesOnPostgreSql()
            Assert.Equal(Belneren.Web.Data.DbSelector.DBType.PgSql, Belneren.Web.Data.DbSelector.DataBaseType)
            Using db As Belneren.Web.Data.iMdb = Belneren.Web.Data.DbSelector.GetDbClass()
                Dim ds As DataSet = db.GetDataSet("select 'admin' as userid union all select 'x'", "users")
                Assert.Equal(2, ds.Tables("users").Rows.Count)
                Assert.Equal("admin", db.ExecuteScalar("select userid from apuser where userid = 'admin'"))
            End Using
        End Sub

    End Class
End Namespace
