/*
 * Tests a job runner from two sides: a job with a mail element is run against a small SMTP
 * listener on the loopback address, and the job's non-public SaveDataTable is called by reflection
 * on a text DataTable to see what lands in a scratch PostgreSQL table. ReceiveOneMail plays the
 * server side of one SMTP conversation and returns every line the client sent, so the mail test
 * can look for the recipient, subject and body in it; the module job tests reuse it. Import
 * creates the scratch table, fills it, reads it back ordered by id and drops it whether or not the
 * save throws.
 */
using System.Configuration;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading.Tasks;
using BelnerenWebBusiness;
using ZendaZa;
using Xunit;

namespace Belneren.Tests.Jobs029
{
    public class ProcessDataTests
    {
        // A job with a sendmail element sends its mail through the SMTP server of 009's settings
        // (here a one-message SMTP listener of the test on 127.0.0.1).
        [Fact]
        public void SendMailJobSendsTheMail()
        {
            // Port 0 lets the system pick a free port, which is read back from LocalEndpoint when
            // the port setting is saved.
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            // The server runs on a pool thread, because the job may block while waiting on the
            // server's replies, which only this task writes.
            Task<string> received = Task.Run(() => ReceiveOneMail(listener));
            // The job takes its SMTP host, port and sender from the stored system settings, so
            // they are saved before the job starts.
            ZendaZa.SystemSettings.SaveSetting("mailsmtp", "127.0.0.1");
            ZendaZa.SystemSettings.SaveSetting("mailport", ((IPEndPoint)listener.LocalEndpoint).Port.ToString());
            ZendaZa.SystemSettings.SaveSetting("mail", "jobs@example.test");

            new ProcessData("<job><sendmail><mailtitle>Job done</mailtitle><mailto>user@example.test</mailto>" +
                "<mailmemo>The import has finished.</mailmemo></sendmail></job>").Start();

            // Waits at most ten seconds for the conversation to end with QUIT or a closed
            // connection; false means the mail never finished.
            Assert.True(received.Wait(10000));
            listener.Stop();
            // The transcript holds the client's lines as sent, so the envelope recipient, the
            // Subject header and the body text are matched as substrings.
            Assert.Contains("RCPT TO:<user@example.test>", received.Result);
            Assert.Contains("Subject: Job done", received.Result);
            Assert.Contains("The import has finished.", received.Result);
        }

        // An importexcel job saves the sheet's rows into its table (here on 009's PostgreSQL provider). The
        // sheet is read through Jet/ACE OLE DB, which Mono lacks, so the rows go to the job's SaveDataTable
        // as that reader gives them: text, with the columns named by the job's cols.
        static DataTable Import(ProcessData job, params string[] prices)
        {
            PgSqlProvider db = new PgSqlProvider(ConfigurationManager.AppSettings["ConnectString"]);
            // "if not exists" lets a table left by an interrupted run be reused; the finally below
            // drops it after each call.
            db.ExecuteSQL("create table if not exists t029_import (id int primary key, price numeric(12,2))");
            try
            {
                DataTable sheet = new DataTable();
                sheet.Columns.Add("id");
                sheet.Columns.Add("price");
                // Ids are 1-based strings and prices stay text: prices "1" and "2" give the rows
                // ("1","1") and ("2","2").
                for (int i = 0; i < prices.Length; i++) sheet.Rows.Add((i + 1).ToString(), prices[i]);
                // SaveDataTable is non-public, so it is looked up by its exact parameter types
                // (provider, table, target table name) and invoked on the given job.
                typeof(ProcessData).GetMethod("SaveDataTable", BindingFlags.NonPublic | BindingFlags.Instance, null,
                    new[] { typeof(PgSqlProvider), typeof(DataTable), typeof(string) }, null).Invoke(job, new object[] { db, sheet, "t029_import" });
                // Read back before the finally drops the table; ordering by id lets callers index
                // the rows by position.
                return db.GetDataTable("select id, price from t029_import order by id");
            }
            finally
            {
                db.ExecuteSQL("drop table t029_import");
            }
        }

        [Fact]
        public void ImportSavesEveryRowWithoutAProgressHandler()
        {
            // A bare job has no ProcessOnChanged subscriber, so this checks both rows are saved
            // when no progress can be reported.
            Assert.Equal(2, Import(new ProcessData("<job/>"), "1", "2").Rows.Count);
        }

        [Fact]
        public void ImportKeepsTheFractionOfADecimalCell()
        {
            ProcessData job = new ProcessData("<job/>");
            // An empty handler makes the job take its path where a progress subscriber exists.
            job.ProcessOnChanged += delegate { };
            // The cell is the text "12.5"; the numeric(12,2) column must hold 12.5, fraction
            // included.
            Assert.Equal(12.5m, Import(job, "12.5").Rows[0]["price"]);
        }

        internal static string ReceiveOneMail(TcpListener listener)
        {
            StringBuilder all = new StringBuilder();
            using (TcpClient client = listener.AcceptTcpClient())
            using (StreamReader reader = new StreamReader(client.GetStream()))
            using (StreamWriter writer = new StreamWriter(client.GetStream()))
            {
                // AutoFlush sends each reply at once; otherwise the client would wait on a
                // greeting still sitting in the buffer.
                writer.AutoFlush = true;
                // SMTP begins with the server's 220 greeting, and the client sends nothing before
                // it.
                writer.Write("220 test\r\n");
                bool data = false;
                string line;
                // Every line is recorded; outside DATA each command other than DATA and QUIT, such
                // as MAIL FROM and RCPT TO, gets a plain 250.
                while ((line = reader.ReadLine()) != null)
                {
                    all.AppendLine(line);
                    if (data)
                    {
                        // Inside DATA, message lines are only recorded until the lone "." that
                        // ends the message, which is answered with 250.
                        if (line == ".") { data = false; writer.Write("250 ok\r\n"); }
                    }
                    else if (line.StartsWith("DATA")) { data = true; writer.Write("354 go\r\n"); }
                    else if (line.StartsWith("QUIT")) { writer.Write("221 bye\r\n"); break; }
                    else writer.Write("250 ok\r\n");
                }
            }
            // The loop ends at QUIT or when the client closes the stream, and the transcript is
            // returned either way.
            return all.ToString();
        }
    }
}
