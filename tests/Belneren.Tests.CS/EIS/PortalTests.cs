using System;
using System.Net;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.WorkFlow;
using Xunit;
using static Belneren.Tests.EIPFREE.EipFreePortalTests;

namespace Belneren.Tests.EIS
{
    // The portals on the running site as a user reaches them: the tablet portal /EIPPAD/ (006, on the
    // classes of 005 and 007), the first login of an EIS store (007), the pages' titles, the login's
    // hand-off, unknown store and verification code, and the pages after logout.
    public class PortalTests
    {
        readonly string run = Guid.NewGuid().ToString("N").Substring(0, 8);

        static string Get(string path, CookieContainer cookies)
        {
            return Send("GET", path, null, cookies, false).Body;
        }

        // The page a dialog of EisHandle.aspx frames.
        static string Frame(string html)
        {
            return HttpUtility.HtmlDecode(Regex.Match(html, "id=\"handleframe\" src=\"([^\"]+)\"").Groups[1].Value);
        }

        [Fact]
        public void TabletPortalLeadsThroughItsLoginToTheDesktopAProgramAndADeskDialog()
        {
            var cookies = new CookieContainer();
            Assert.EndsWith("/EIPPAD/Login.aspx?apid=01", Send("GET", "/EIPPAD/Default.aspx?apid=01", null, cookies, false).Location);
            // the unlicensed site's login page sends to the activation page: the test logs in behind it
            Assert.EndsWith("/gen/Activate.aspx", Send("GET", "/EIPPAD/Login.aspx?apid=01", null, cookies, false).Location);
            string json = "{\"Userid\":\"admin\",\"userpwd\":\"admin\",\"LicenseKey\":\"\",\"LgType\":\"zh-tw\",\"VerifyCode\":\"\",\"_StoreId\":\"\"}";
            Assert.Equal("{\"d\":true}", Send("POST", "/EIPPAD/Login.aspx/LoginInSystem", json, cookies, false).Body);
            Assert.Contains("openHandle('set')", Get("/EIPPAD/MainMenu.aspx", cookies));
            string menus = Regex.Unescape(Send("POST", "/EIPPAD/MainMenu.aspx/getMenus", "{\"pid\":\"ACT\",\"tbName\":\"apmenu\"}", cookies, false).Body);
            Match pg = Regex.Match(menus, "loadpg\\('\\.\\./common/([^']+)','([^']+)'");
            Assert.Equal("{\"d\":\"\"}", Send("POST", "/EIPPAD/MainMenu.aspx/beforepgload", "{\"pgid\":\"" + pg.Groups[2].Value + "\"}", cookies, false).Body);
            Assert.Contains("<iframe", Get("/common/" + pg.Groups[1].Value + "?pgid=" + pg.Groups[2].Value, cookies));
            Assert.Contains("Administrator</span>", Get("/EIPPAD/" + Frame(Get("/EIPPAD/EisHandle.aspx?HD=set", cookies)), cookies));
            Assert.Contains("Login.aspx?apid=", Get("/EIPPAD/Logout.aspx", cookies));
        }

        [Fact]
        public void FirstLoginOfAStoreChangesThePasswordAndTheUserSeesTheMessages()
        {
            string store = "S" + run, user = "u" + run, login = "/EIS/default.aspx?StoreID=" + store;
            ApprovalTests.Sql("insert into stores (storeid, storename, connectstring, erpadr, firstlogin, isallow) select '" + store + "', '" + store + "', connectstring, '1', '1', '1' from stores where storeid = '01'");
            // password admin (stored as the seed stores it) and a message to the user
            ApprovalTests.Sql("insert into apuser (userid, uname, userpwd, loginuser, compid, groupid) values ('" + user + "', '" + user + "', 'TpgPkzTKt8Y=', '1', '01', '01')");
            ApprovalTests.Sql("insert into apmessageh (recempid, sendempid, title, memo, ddate) values ('" + user + "', 'admin', 'T" + run + "', 'memo', '2026/01/01')");
            var cookies = new CookieContainer();
            Assert.Contains("document.location.href='ModifyPwd.aspx?storeid=" + store + "'", Get(login, cookies));
            string page = Get("/EIS/ModifyPwd.aspx?storeid=" + store, cookies);
            string saved = EisPortalTests.PostForm("/EIS/ModifyPwd.aspx?storeid=" + store, page, "Userid=" + user + "&OldPwd=admin&NewPwd=n" + run + "&NewPwd2=n" + run + "&SaveBtn=x", cookies).Body;
            Assert.Contains(Resource("Save_Success"), saved);
            Assert.DoesNotContain("ModifyPwd.aspx", Get(login, cookies));
            Assert.Equal("{\"d\":true}", EisPortalTests.LoginInSystem(user, "n" + run, store, cookies).Body);
            try
            {
                Assert.Contains("<td>T" + run + "</td>", Get("/EIS/" + Frame(Get("/EIS/EisHandle.aspx?HD=Alerts", cookies)), cookies));
            }
            finally { Get("/EIS/logout.aspx", cookies); }
        }

        [Fact]
        public void EisLabelsShowTheirTexts()
        {
            Assert.Contains(">" + Resource("EIS_EisSetingHandle_user") + "：Administrator<", Get("/EIS/EisSetingHandle.aspx", LoggedIn()));
        }

        // The hand-off from another page (no password) logs a user of the store in, and answers a
        // user who is not there with its message.
        [Fact]
        public void LoginRedirectLogsTheUserInOrAnswersItsMessage()
        {
            var cookies = new CookieContainer();
            Reply r = Send("POST", "/EIPFREE/Login.aspx/LoginRedirect", "{\"Userid\":\"nosuch" + run + "\",\"LgType\":\"zh-tw\",\"_StoreId\":\"01\"}", cookies, false);
            Assert.Matches("開帳|开帐|activate", JsonMessage(r.Body));
            Assert.Equal("{\"d\":true}", Send("POST", "/EIPFREE/Login.aspx/LoginRedirect", "{\"Userid\":\"admin\",\"LgType\":\"zh-tw\",\"_StoreId\":\"01\"}", cookies, false).Body);
            Get("/EIPFREE/Logout.aspx", cookies);
        }

        // The hand-off to store 01 reads store 01's database, also just after a login to another store
        // (here one whose database, the schema jxwfree alone, has no users).
        [Fact]
        public void LoginRedirectReadsTheDatabaseOfItsOwnStore()
        {
            string store = "D" + run;
            ApprovalTests.Sql("insert into stores (storeid, storename, connectstring) select '" + store + "', '" + store + "', connectstring || ';Search Path=jxwfree' from stores where storeid = '01'");
            string json = "{\"Userid\":\"admin\",\"userpwd\":\"admin\",\"LicenseKey\":\"\",\"LgType\":\"zh-tw\",\"VerifyCode\":\"\",\"_StoreId\":\"" + store + "\"}";
            Assert.NotEqual("{\"d\":true}", Send("POST", "/EIPFREE/Login.aspx/LoginInSystem", json, new CookieContainer(), false).Body);
            var cookies = new CookieContainer();
            Assert.Equal("{\"d\":true}", Send("POST", "/EIPFREE/Login.aspx/LoginRedirect", "{\"Userid\":\"admin\",\"LgType\":\"zh-tw\",\"_StoreId\":\"01\"}", cookies, false).Body);
            Get("/EIPFREE/Logout.aspx", cookies);
        }

        [Fact]
        public void LoginWithAnUnknownStoreAnswersTheLoginError()
        {
            Reply r = EisPortalTests.LoginInSystem("admin", "not-the-password", "nosuch" + run, new CookieContainer());
            Assert.Equal(Resource("Default_LoginError"), JsonMessage(r.Body));
        }

        [Fact]
        public void WrongCodeOnTheLoginShowsTheCodeMessage()
        {
            var cookies = new CookieContainer();
            string src = Regex.Match(Get("/EIS/default.aspx?StoreID=01", cookies), "id=\"codeimg\" src=\"([^\"]+)\"").Groups[1].Value;
            Assert.Equal(200, Send("GET", new Uri(new Uri(Site + "/EIS/"), src).AbsoluteUri, null, cookies, false).Status);
            string json = "{\"Userid\":\"admin\",\"userpwd\":\"admin\",\"LicenseKey\":\"\",\"LgType\":\"zh-tw\",\"VerifyCode\":\"-\",\"_StoreId\":\"01\"}";
            Assert.Equal("錯誤的驗證碼！請重新輸入", JsonMessage(Send("POST", "/EIS/default.aspx/LoginInSystem", json, cookies, false).Body));
        }

        // Each page reads the login's store before it sends a request without a login on; asked
        // several times, as the frames of a desktop do.
        [Fact]
        public void PagesAfterLogoutSendToTheLogin()
        {
            CookieContainer cookies = LoggedIn();
            Get("/EIPFREE/Logout.aspx", cookies);
            for (int i = 0; i < 3; i++)
                foreach (string page in new[] { "/EIPFREE/Default.aspx", "/EIPFREE/Settings.aspx", "/EIS/MainMenu.aspx", "/EIS/EisSetting.aspx", "/EIS/EisSetingHandle.aspx", "/EIPPAD/MainMenu.aspx", "/EIPPAD/OpenAlerts.aspx" })
                {
                    Reply r = Send("GET", page, null, cookies, false);
                    Assert.True(r.Status == 302 && r.Location.Contains("/Default.aspx"), page + ": " + r.Status + " " + r.Location);
                }
        }
    }
}
