using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.WorkFlow
{
    // The approval of a document (/WorkFlow/, 026) on the running site, behind the login as the seeded
    // admin. Each test sends its own document (ACT0202 voucher, a number of this run) with two steps
    // for admin, as the EIS list of documents to approve (EisShare.HIDSQL) links it.
    public class ApprovalTests
    {
        readonly CookieContainer cookies = EipFreePortalTests.LoggedIn();
        readonly string hid = "WF" + Guid.NewGuid().ToString("N").Substring(0, 10);

        string Query { get { return "programid=ACT0202&hid=" + hid + "&compid=01"; } }

        // Runs SQL on the site's database as the test's App.config names it, and gives the first value.
        // Read from the file and run through Npgsql: once System.Web has run in this process
        // (HttpUtility), ConfigurationManager.AppSettings reads empty and DbSelector can't start.
        internal static object Sql(string sql)
        {
            var config = new System.Xml.XmlDocument();
            config.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile);
            using (var connection = new Npgsql.NpgsqlConnection(config.SelectSingleNode("/configuration/appSettings/add[@key='ConnectString']/@value").Value))
            {
                connection.Open();
                return new Npgsql.NpgsqlCommand(sql, connection).ExecuteScalar();
            }
        }

        void SendForApproval()
        {
            Sql("insert into apapproveh(prg_name,hid,compid,key1,key2,adduser) values('ACT0202','" + hid + "','01','compid=01','hid=" + hid + "','admin')");
            Sql("insert into apappnext(prg_name,hid,compid,stepno,userid,codek) values('ACT0202','" + hid + "','01',1,'admin','0'),('ACT0202','" + hid + "','01',2,'admin','0')");
        }

        string Get(string path)
        {
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("GET", path, null, cookies, false);
            Assert.Equal(200, r.Status);
            return r.Body;
        }

        // Presses Save on CheckForm with the decision and comment.
        string Approve(string html, string codek, string memo)
        {
            var form = new StringBuilder("__EVENTTARGET=&__EVENTARGUMENT=");
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"(__\\w+)\" id=\"__\\w+\" value=\"([^\"]*)\""))
                if (!m.Groups[1].Value.StartsWith("__EVENT"))
                    form.Append("&" + m.Groups[1].Value + "=" + HttpUtility.UrlEncode(HttpUtility.HtmlDecode(m.Groups[2].Value)));
            string bodyno = Regex.Match(html, "value=\"(\\d+)\" name=\"bodyno\"").Groups[1].Value;
            form.Append("&codek=" + codek + "&codekc=01&memo=" + HttpUtility.UrlEncode(memo) + "&bodyno=" + bodyno + "&SaveBtn=x");
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("POST", "/WorkFlow/CheckForm.aspx?" + Query, form.ToString(), cookies, false, "application/x-www-form-urlencoded");
            Assert.Equal(200, r.Status);
            return r.Body;
        }

        static string Message(string html)
        {
            MatchCollection m = Regex.Matches(html, "errmsg\\d+=\"((?:[^\"\\\\]|\\\\.)*)\"");
            return m.Count == 0 ? "" : m[m.Count - 1].Groups[1].Value;
        }

        [Fact]
        public void EachStepIsApprovedInTurnAndThenSaveIsClosed()
        {
            SendForApproval();
            string handle = Get("/WorkFlow/CheckHandle.aspx?" + Query);
            Assert.Contains("src=\"checkhandle1.aspx?" + Query + "\"", handle);
            Assert.Contains("src=\"CheckForm.aspx?" + Query + "\"", handle);
            Assert.Contains("src=\"../ACT/ACT0202f.aspx?compid=01&hid=" + hid + "\"", Get("/WorkFlow/checkhandle1.aspx?" + Query));

            string html = Approve(Get("/WorkFlow/CheckForm.aspx?" + Query), "1", "first " + hid);
            Assert.Equal(EipFreePortalTests.Resource("WKF_OK"), Message(html));
            Assert.Matches("<td>1</td><td>Administrator</td><td>[0-9/]{10}</td><td>同意</td><td>first " + hid + "</td>", html);

            html = Approve(Get("/WorkFlow/CheckForm.aspx?" + Query), "2", "second " + hid);
            Assert.Matches("<td>2</td><td>Administrator</td><td>[0-9/]{10}</td><td>不同意</td><td>second " + hid + "</td>", html);

            // every step decided: nothing left to save
            Assert.Matches("<input type=\"submit\" name=\"SaveBtn\" value=\"[^\"]*\" disabled=\"disabled\"", Get("/WorkFlow/CheckForm.aspx?" + Query));
        }
    }
}
