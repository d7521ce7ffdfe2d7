using System.Collections;
using System.Configuration;
using System.Data;
using DataAccess;
using Npgsql;
using Xunit;

namespace Belneren.Tests.DataAccess004
{
    public class PgSqlProviderTests
    {
        // 004's PostgreSQL provider reads the site's seeded administrator, and a failing statement
        // in RunSqlTransaction rolls back the statements before it.
        [Fact]
        public void RunsQueriesAndRollsBackAFailedTransaction()
        {
            PgSqlProvider db = new PgSqlProvider(ConfigurationManager.AppSettings["ConnectString"]);
            DataTable dt = db.GetDataTable("select userid from apuser where userid='admin'");
            Assert.Equal(1, dt.Rows.Count);

            db.ExecuteSQL("create table if not exists t004_provider (id int primary key)");
            try
            {
                ArrayList sqls = new ArrayList();
                sqls.Add("insert into t004_provider values (1)");
                sqls.Add("insert into t004_provider values (1)");
                Assert.ThrowsAny<System.Exception>(() => db.RunSqlTransaction(sqls));
                Assert.Equal(0L, db.ExecuteScalar("select count(*) from t004_provider"));
            }
            finally
            {
                db.ExecuteSQL("drop table t004_provider");
            }
        }

        // A command of the caller's own, passed to GetDataAdapter once the provider's adapter exists,
        // is the one the adapter runs.
        [Fact]
        public void DataAdapterRunsTheCommandPassedToIt()
        {
            PgSqlProvider db = new PgSqlProvider(ConfigurationManager.AppSettings["ConnectString"]);
            Assert.Equal(1, db.GetDataTable("select userid from apuser where userid='admin'").Rows.Count);
            DataTable dt = new DataTable();
            db.GetDataAdapter(new NpgsqlCommand("select 2 as n", db.getConnection())).Fill(dt);
            Assert.Equal(2, dt.Rows[0]["n"]);
        }
    }
}
