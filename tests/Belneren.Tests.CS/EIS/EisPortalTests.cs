/*
 * Tests the store portal over HTTP, each test with its own cookie container. Logins go through the
 * JSON page method LoginInSystem or through form hand-offs, and the desktop pages are then fetched
 * with the same cookies. EisLoggedIn runs a test between a login as admin of store 01 and a
 * logout. WebForms pages are posted through PostForm, which sends back the __VIEWSTATE read from
 * the page fetched just before.
 */
using System;
using System.Net;
using System.Text.RegularExpressions;
using Xunit;
using static Belneren.Tests.EIPFREE.EipFreePortalTests;

namespace Belneren.Tests.EIS
{
    // The store portal /EIS/ (007) on the running site: the login page of store 01 (seed: erpadr '1',
    // isallow '1', no IP ranges), its page method LoginInSystem, the desktop MainMenu.aspx with its
    // page methods, the login hand-off LogVerify.aspx and logout.aspx.
    public class EisPortalTests
    {
        internal static Reply LoginInSystem(string user, string pwd, string store, CookieContainer cookies)
        {
            // The values are concatenated in without escaping, so they must hold no quote or
            // backslash for the JSON to stay valid; the licence key and verify code go empty.
            string json = "{\"Userid\":\"" + user + "\",\"userpwd\":\"" + pwd + "\",\"LicenseKey\":\"\",\"LgType\":\"zh-tw\",\"VerifyCode\":\"\",\"_StoreId\":\"" + store + "\"}";
            return Send("POST", "/EIS/default.aspx/LoginInSystem", json, cookies, false);
        }

        // Store 01 lets 5 users be online at once (stores.maxonline null): each test logs out again.
        static void EisLoggedIn(Action<CookieContainer> test)
        {
            var cookies = new CookieContainer();
            // The test runs only once the page method has answered true; a failed login stops
            // here, before any logout is needed.
            Assert.Equal("{\"d\":true}", LoginInSystem("admin", "admin", "01", cookies).Body);
            // The logout sits in finally so that a failed assertion still gives back the store's
            // online slot.
            try { test(cookies); }
            finally { Send("GET", "/EIS/logout.aspx", null, cookies, false); }
        }

        [Fact]
        public void LoginPageOfAStoreShowsTheLoginForm()
        {
            Reply r = Send("GET", "/EIS/default.aspx?StoreID=01", null, new CookieContainer(), false);
            Assert.Equal(200, r.Status);
            Assert.Contains("id=\"storeid\" type=\"text\" value=\"01\"", r.Body);
            Assert.Contains("<option value=\"zh-tw\">", r.Body);
        }

        [Fact]
        public void UnknownStoreIsNotFound()
        {
            // A random six-character suffix gives a store code that the seed does not hold; the
            // page still answers 200 and shows its message in the body.
            Reply r = Send("GET", "/EIS/default.aspx?StoreID=nosuch" + Guid.NewGuid().ToString("N").Substring(0, 6), null, new CookieContainer(), false);
            Assert.Equal(200, r.Status);
            Assert.Contains("店家代碼不存在!", r.Body);
        }

        [Fact]
        public void LoginInSystemOpensTheDesktopWithTheUserAndModules()
        {
            EisLoggedIn(cookies =>
            {
                Reply r = Send("GET", "/EIS/MainMenu.aspx", null, cookies, false);
                Assert.Equal(200, r.Status);
                Assert.Contains("id=\"username\">Administrator<", r.Body);
                Assert.Contains("showOutLookBarAnsyc(this,&#39;ACT&#39;)", r.Body);
            });
        }

        [Fact]
        public void WrongPasswordGivesTheLoginError()
        {
            var cookies = new CookieContainer();
            Reply r = LoginInSystem("admin", "not-the-password", "01", cookies);
            // A page method that fails answers 500 with a JSON object whose Message carries the
            // error; Unescape turns its escaped characters back before the compare with the
            // resource text.
            Assert.Equal(500, r.Status);
            Assert.Contains("\"Message\":\"" + Resource("Default_LoginError") + "\"", Regex.Unescape(r.Body));
        }

        [Fact]
        public void GetMenusListsTheProgramsOfAModule()
        {
            EisLoggedIn(cookies =>
            {
                Reply r = Send("POST", "/EIS/MainMenu.aspx/getMenus", "{\"pid\":\"ACT\",\"tbName\":\"apmenu\"}", cookies, false);
                Assert.Equal(200, r.Status);
                Assert.Contains("loadpg('../common/", Regex.Unescape(r.Body));
            });
        }

        [Fact]
        public void OpenedProgramIsKeptInTheHistory()
        {
            string pgid = "t" + Guid.NewGuid().ToString("N").Substring(0, 8);
            string json = "{\"pghandle\":\"../common/pghandle.aspx\",\"pgid\":\"" + pgid + "\",\"pgname\":\"" + pgid + "\",\"programPath\":\"T>>" + pgid + "\"}";
            EisLoggedIn(cookies =>
            {
                Reply r = Send("POST", "/EIS/MainMenu.aspx/RemeberHistory", json, cookies, false);
                Assert.Equal(200, r.Status);
                Assert.Equal("{\"d\":null}", r.Body);
            });
        }

        [Fact]
        public void LogVerifyHandsTheUserOfAnotherSiteToTheDesktop()
        {
            var cookies = new CookieContainer();
            try
            {
                // A plain form post like one from another site; the page answers with a script
                // redirect, and the cookies it sets are what let the following GET of the desktop
                // show the user.
                Reply r = Send("POST", "/EIS/LogVerify.aspx", "storeid=01&userid=admin&passward=admin", cookies, false, "application/x-www-form-urlencoded");
                Assert.Contains("document.location.href='MainOpen.aspx'", r.Body);
                Assert.Contains("id=\"username\">Administrator<", Send("GET", "/EIS/MainMenu.aspx", null, cookies, false).Body);
            }
            finally { Send("GET", "/EIS/logout.aspx", null, cookies, false); }
        }

        // The hand-offs of LogVerify.aspx and of the store's login page take the user's password.
        [Fact]
        public void HandOffWithAWrongPasswordDoesNotLogIn()
        {
            var cookies = new CookieContainer();
            try
            {
                Reply r = Send("POST", "/EIS/LogVerify.aspx", "storeid=01&userid=admin&passward=not-the-password", cookies, false, "application/x-www-form-urlencoded");
                Assert.Contains(Resource("Default_LoginError"), Regex.Unescape(r.Body));
                // The store's login page gets the same wrong hand-off; its answer is not checked,
                // only that the desktop afterwards shows no user.
                Send("POST", "/EIS/default.aspx?StoreID=01", "storeid=01&userid=admin&passward=not-the-password", cookies, false, "application/x-www-form-urlencoded");
                Assert.DoesNotContain("id=\"username\">Administrator<", Send("GET", "/EIS/MainMenu.aspx", null, cookies, false).Body);
            }
            finally { Send("GET", "/EIS/logout.aspx", null, cookies, false); }
        }

        // A day's entry of the desk's calendar (EisHandle.aspx?HD=RiCheng) is the logged-in user's.
        [Fact]
        public void CalendarEntryIsSavedForTheUser()
        {
            string title = "T" + Guid.NewGuid().ToString("N").Substring(0, 8);
            EisLoggedIn(cookies =>
            {
                // A fixed date, so the database check below can find the row by it; the page is
                // fetched first so that its __VIEWSTATE can go with the save.
                const string page = "/EIS/RiCheng.aspx?HD=RiCheng&DDate=2030/01/01";
                Reply r = PostForm(page, Send("GET", page, null, cookies, false).Body, "RLTitle=" + title + "&Memo=m&SaveBtn=x", cookies);
                Assert.Contains(Resource("Save_Success"), r.Body);
                // The saved row is read straight from the database by the user admin and the date,
                // which ties the entry to the logged-in user.
                Assert.Equal(title, Belneren.Tests.WorkFlow.ApprovalTests.Sql("select title from apsalecalendar where empid='admin' and ddate='2030/01/01'"));
                Assert.Contains(title, Send("GET", page, null, cookies, false).Body);
            });
        }

        [Fact]
        public void LogoutEndsTheLogin()
        {
            var cookies = new CookieContainer();
            Assert.Equal("{\"d\":true}", LoginInSystem("admin", "admin", "01", cookies).Body);
            Reply r = Send("GET", "/EIS/logout.aspx", null, cookies, false);
            // No try/finally here: the logout is itself the step under test, and its answer is a
            // script that closes the window.
            Assert.Contains("top.close();", r.Body);
            Assert.DoesNotContain("id=\"username\">Administrator<", Send("GET", "/EIS/MainMenu.aspx", null, cookies, false).Body);
        }

        // The single sign-on logout (jky=logout) sends back to the page with its other parameters,
        // also when the key comes first.
        [Fact]
        public void SsoLogoutSendsBackToThePageWithItsOtherParameters()
        {
            Reply r = Send("GET", "/EIS/CheckSSO.aspx?jky=logout&sys=EIS&uid=01", null, new CookieContainer(), false);
            Assert.Equal(302, r.Status);
            // Only the jky pair is dropped: jky=logout&sys=EIS&uid=01 comes back as
            // sys=EIS&uid=01, with the other parameters in their order.
            Assert.EndsWith("/EIS/CheckSSO.aspx?sys=EIS&uid=01", r.Location);
        }
        internal static string ViewState(string body)
        {
            // Takes the value of the hidden __VIEWSTATE field; when the body has none, the match
            // fails and an empty string is returned.
            return Regex.Match(body, "id=\"__VIEWSTATE\" value=\"([^\"]*)\"").Groups[1].Value;
        }

        internal static Reply PostForm(string path, string body, string fields, CookieContainer cookies)
        {
            // The view state is escaped because characters such as + and = would otherwise be read
            // as form syntax; the fields go as given, so callers escape their own names and
            // values.
            return Send("POST", path, "__VIEWSTATE=" + Uri.EscapeDataString(ViewState(body)) + "&" + fields, cookies, false, "application/x-www-form-urlencoded");
        }

        [Fact]
        public void DeskSettingCloseFrontMenuIsSaved()
        {
            EisLoggedIn(cookies =>
            {
                Reply page = Send("GET", "/EIS/EisSetting.aspx", null, cookies, false);
                // The test flips whatever state the setting has, so it passes whichever value an
                // earlier run left.
                bool was = page.Body.Contains("name=\"CloseFrontMenu\" checked=\"checked\"");
                // An unchecked checkbox is sent by leaving its field out, so clearing it posts
                // only SaveBtn.
                Reply r = PostForm("/EIS/EisSetting.aspx", page.Body, (was ? "" : "CloseFrontMenu=on&") + "SaveBtn=x", cookies);
                Assert.Contains(Resource("Save_Success"), r.Body);
                Assert.Equal(!was, Send("GET", "/EIS/EisSetting.aspx", null, cookies, false).Body.Contains("name=\"CloseFrontMenu\" checked=\"checked\""));
            });
        }

        [Fact]
        public void DesktopRoleIsAddedAndDeleted()
        {
            string roleid = "R" + Guid.NewGuid().ToString("N").Substring(0, 8);
            EisLoggedIn(cookies =>
            {
                Reply page = Send("GET", "/EIS/tmpRole.aspx", null, cookies, false);
                Reply added = PostForm("/EIS/tmpRole.aspx", page.Body, "AddBtn=x", cookies);
                // the new row is the last one of the grid
                string row = Regex.Match(added.Body, "name=\"(IDataGrid1\\$ctl\\d+)\\$RoleId\"(?![\\s\\S]*\\$RoleId\")").Groups[1].Value;
                Reply saved = PostForm("/EIS/tmpRole.aspx", added.Body, Uri.EscapeDataString(row + "$RoleId") + "=" + roleid + "&" + Uri.EscapeDataString(row + "$RoleName") + "=Role&" + Uri.EscapeDataString(row + "$isdis") + "=true&SaveBtn=x", cookies);
                Assert.Contains(Resource("Save_Success"), saved.Body);
                Assert.Contains("value=\"" + roleid + "\"", saved.Body);
                // The delete posts the role id in delRecord along with the saved page's view
                // state, and the role's value must then be gone from the grid.
                Reply deleted = PostForm("/EIS/tmpRole.aspx", saved.Body, "delRecord=" + roleid + "&DelBtn=x", cookies);
                Assert.DoesNotContain("value=\"" + roleid + "\"", deleted.Body);
            });
        }

        // An upload whose UploadID the site does not know (e.g. a page older than the site's start)
        // answers the page's message.
        [Fact]
        public void UploadWithAnUnknownUploadIDAsksForTheFile()
        {
            EisLoggedIn(cookies =>
            {
                const string page = "/EIS/EisUploadFile.aspx?storeid=01";
                // A fresh Guid is an UploadID the site cannot know, and no file is posted with it.
                Reply r = PostForm(page, Send("GET", page, null, cookies, false).Body, "UploadID=" + Guid.NewGuid() + "&UpBtn=Upload", cookies);
                Assert.Equal(200, r.Status);
                Assert.Contains("請選擇一個你要上傳的文件!", r.Body);
            });
        }
    }
}
