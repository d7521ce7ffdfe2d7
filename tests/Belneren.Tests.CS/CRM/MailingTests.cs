/*
 * Drives the customer mailing page over raw HTTP with a login cookie. Rows are put straight into
 * the database first, and each test then checks the page's message and the stored crmdms row. Get
 * fetches the page. Click rebuilds the WebForms postback from the hidden fields of a page fetched
 * earlier, so each Click needs HTML from the same cookies. Message picks the last errmsg text out
 * of the reply.
 */
using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.CRM
{
    // The customer mailing request of /CRM/ (003, CRM010501) on the running site, behind the login as
    // the seeded admin: Query gathers the e-mails of the customers picked, Execute keeps the request
    // (crmdms) under the next CRM010503 number.
    public class MailingTests
    {
        /// <summary>
        /// Not readonly because AUserWithoutANameKeepsTheMailing swaps in a fresh container logged
        /// in as another user, and Get and Click then send that one.
        /// </summary>
        CookieContainer cookies = EipFreePortalTests.LoggedIn();
        /// <summary>
        /// The first eight hex digits of a new Guid ("N" has no dashes), added to ids, names and
        /// titles so this run's rows stand apart in the shared database.
        /// </summary>
        readonly string run = Guid.NewGuid().ToString("N").Substring(0, 8);
        const string Page = "/CRM/CRM010501.aspx";

        string Get()
        {
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("GET", Page, null, cookies, false);
            Assert.Equal(200, r.Status);
            return r.Body;
        }

        // Presses a toolbar button (__doPostBack('btn', tag)) with the given fields.
        string Click(string html, string button, params string[] fields)
        {
            // The target is always btn and the argument names the button, the same pair a toolbar
            // __doPostBack sends.
            var form = new StringBuilder("__EVENTTARGET=btn&__EVENTARGUMENT=" + button);
            // Copies each hidden double-underscore field (view state and the like) except the two
            // __EVENT ones already written; values are HTML-decoded from the markup, then
            // URL-encoded for the body.
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"(__\\w+)\" id=\"__\\w+\" value=\"([^\"]*)\""))
                if (!m.Groups[1].Value.StartsWith("__EVENT"))
                    form.Append("&" + m.Groups[1].Value + "=" + HttpUtility.UrlEncode(HttpUtility.HtmlDecode(m.Groups[2].Value)));
            // fields go in name, value pairs, so an odd count indexes past the end on the last
            // pair.
            for (int i = 0; i < fields.Length; i += 2)
                form.Append("&" + HttpUtility.UrlEncode(fields[i]) + "=" + HttpUtility.UrlEncode(fields[i + 1]));
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("POST", Page, form.ToString(), cookies, false, "application/x-www-form-urlencoded");
            Assert.Equal(200, r.Status);
            return r.Body;
        }

        static string Message(string html)
        {
            // Allows backslash-escaped characters inside the quotes; the last match wins, and a
            // page without any gives "".
            MatchCollection m = Regex.Matches(html, "errmsg\\d+=\"((?:[^\"\\\\]|\\\\.)*)\"");
            return m.Count == 0 ? "" : m[m.Count - 1].Groups[1].Value;
        }

        [Fact]
        public void TheCustomersPickedGiveTheMailingThatIsKept()
        {
            // two level-A customers of area 01 with an e-mail, one of level B, one without e-mail
            Belneren.Tests.WorkFlow.ApprovalTests.Sql("insert into cust(compid,custid,shortname,email,codec,codesx,codear,postid) values" +
                   "('01','A" + run + "','Shop " + run + "','a" + run + "@example.test','A','01','01','100')," +
                   "('01','B" + run + "','Shop " + run + "','b" + run + "@example.test','A','01','01','100')," +
                   "('01','C" + run + "','Shop " + run + "','c" + run + "@example.test','B','01','01','100')," +
                   "('01','D" + run + "','Shop " + run + "','','A','01','01','100')");

            // Level A, codesx empty, the first area box ticked and the run as short name: of the
            // four rows only A and B are counted, C being level B and D having no e-mail.
            string html = Click(Get(), "Query", "crlevel", "A", "codesx", "", "codeAR$0", "on", "shortname", run);
            Assert.Contains("共搜尋到2會員", html);
            // The mailto box joins the found addresses with commas and ends with one, so splitting
            // gives two addresses and a trailing empty string.
            string mailto = HttpUtility.HtmlDecode(Regex.Match(html, "id=\"mailto\"[^>]*>\\s*([^<]*)<").Groups[1].Value);
            Assert.Equal(new[] { "a" + run + "@example.test", "b" + run + "@example.test", "" }, mailto.Split(','));

            // Both Execute clicks post back the Query reply, so the second does not build on the
            // first's answer.
            Assert.Equal("郵件主旨不能為空！", Message(Click(html, "Execute", "mailto", mailto, "mail", "admin@example.test", "mailtitle", "")));
            Assert.Equal("提交成功!", Message(Click(html, "Execute", "mailto", mailto, "mail", "admin@example.test", "mailtitle", "News " + run, "mailmemo", "hello")));
            // The request is found by its title and must keep the mailto text exactly as posted.
            Assert.Equal(mailto, Belneren.Tests.WorkFlow.ApprovalTests.Sql("select mailto from crmdms where mailtitle='News " + run + "'"));
        }

        // A user without a name (apuser.uname null) keeps a request too.
        [Fact]
        public void AUserWithoutANameKeepsTheMailing()
        {
            Belneren.Tests.WorkFlow.ApprovalTests.Sql("insert into apuser (userid, uname, userpwd, loginuser, compid, groupid) values ('n" + run + "', null, 'TpgPkzTKt8Y=', '1', '01', '01')");
            Belneren.Tests.WorkFlow.ApprovalTests.Sql("insert into apuserrole (userid, roleid) values ('n" + run + "', 'ADMIN')");
            // Replaced before the login, so the following Get and Click run as the new user rather
            // than admin.
            cookies = new CookieContainer();
            Assert.Equal("{\"d\":true}", EipFreePortalTests.Send("POST", "/EIPFREE/Login.aspx/LoginInSystem", "{\"Userid\":\"n" + run + "\",\"userpwd\":\"admin\",\"LicenseKey\":\"\",\"LgType\":\"zh-tw\",\"VerifyCode\":\"\",\"_StoreId\":\"\"}", cookies, false).Body);
            Assert.Equal("提交成功!", Message(Click(Get(), "Execute", "mailto", "a" + run + "@example.test,", "mail", "admin@example.test", "mailtitle", "Nameless " + run)));
            // addid holds the id of the user who made the request, here the nameless one.
            Assert.Equal("n" + run, Belneren.Tests.WorkFlow.ApprovalTests.Sql("select addid from crmdms where mailtitle='Nameless " + run + "'"));
        }

        // A customer without a short name or postal code is found when those fields are left empty.
        [Fact]
        public void ACustomerWithoutShortNameOrPostalCodeIsFound()
        {
            // shortname and postid are left out of the insert; the query narrows by the run in the
            // email box.
            Belneren.Tests.WorkFlow.ApprovalTests.Sql("insert into cust(compid,custid,email,codec,codesx,codear) values('01','E" + run + "','e" + run + "@example.test','A','01','01')");
            Assert.Contains("共搜尋到1會員", Click(Get(), "Query", "crlevel", "A", "codesx", "", "email", run));
        }
    }
}
