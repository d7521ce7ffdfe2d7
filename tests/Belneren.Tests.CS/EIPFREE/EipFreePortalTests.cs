/*
 * Shared HTTP helpers for every site test, plus the portal's own tests. Send makes one request
 * against Site with the caller's CookieContainer, so the cookie set by the login rides along on
 * later calls. LoggedIn hands out a fresh container logged in as admin, and other test classes
 * build on it. Resource reads expected texts from the source tree's web.config and language file,
 * so tests compare against the site's own wording. JsonMessage pulls the Message of a failed page
 * method's reply.
 */
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using Xunit;

namespace Belneren.Tests.EIPFREE
{
    // The portal /EIPFREE/ (005) on the running site: the start, the login page method, the desktop,
    // shortcuts and logout. The seeded administrator is admin / admin with the role ADMIN, which has
    // the rights of the POP programs pop010101 and pop010102.
    public class EipFreePortalTests
    {
        // BELNEREN_SITE points the tests at another copy of the site (a helper's own ports).
        internal static readonly string Site = Environment.GetEnvironmentVariable("BELNEREN_SITE") ?? "http://127.0.0.1:8080";

        /// <summary>
        /// One reply: status code, the Location header or "" when absent, the body read as UTF-8,
        /// the absolute path of the final URL after any redirects, and all headers.
        /// </summary>
        internal class Reply
        {
            public int Status;
            public string Location = "";
            public string Body = "";
            public string Url = "";
            public WebHeaderCollection Headers;
        }

        /// <summary>
        /// json is any request body, not only JSON, and null sends none. follow decides whether
        /// redirects are followed. A path starting with http is used as given; any other path is
        /// joined to Site.
        /// </summary>
        internal static Reply Send(string method, string path, string json, CookieContainer cookies, bool follow, string contentType = "application/json; charset=utf-8")
        {
            var req = (HttpWebRequest)WebRequest.Create(path.StartsWith("http") ? path : Site + path);
            req.Method = method;
            req.AllowAutoRedirect = follow;
            req.CookieContainer = cookies;
            req.Headers["Accept-Language"] = "zh-tw";
            if (json != null)
            {
                byte[] data = Encoding.UTF8.GetBytes(json);
                req.ContentType = contentType;
                req.ContentLength = data.Length;
                // The length is set before the stream opens and the body is written in one piece.
                using (Stream s = req.GetRequestStream()) s.Write(data, 0, data.Length);
            }
            HttpWebResponse resp;
            // HttpWebRequest throws on 4xx and 5xx answers; taking ex.Response turns those into a
            // Reply too, so tests can assert a 500. Failures with no response still throw.
            try { resp = (HttpWebResponse)req.GetResponse(); }
            catch (WebException ex) when (ex.Response != null) { resp = (HttpWebResponse)ex.Response; }
            using (resp)
            using (var reader = new StreamReader(resp.GetResponseStream(), Encoding.UTF8))
            {
                return new Reply
                {
                    Status = (int)resp.StatusCode,
                    Location = resp.Headers["Location"] ?? "",
                    Body = reader.ReadToEnd(),
                    Url = resp.ResponseUri.AbsolutePath,
                    Headers = resp.Headers
                };
            }
        }

        static Reply LoginInSystem(string user, string pwd, CookieContainer cookies)
        {
            // Only user and password vary; LgType is zh-tw like the Accept-Language header, and
            // the other fields go empty.
            string json = "{\"Userid\":\"" + user + "\",\"userpwd\":\"" + pwd + "\",\"LicenseKey\":\"\",\"LgType\":\"zh-tw\",\"VerifyCode\":\"\",\"_StoreId\":\"\"}";
            return Send("POST", "/EIPFREE/Login.aspx/LoginInSystem", json, cookies, false);
        }

        internal static CookieContainer LoggedIn()
        {
            // A new container on each call, so each caller holds its own session.
            var cookies = new CookieContainer();
            Reply r = LoginInSystem("admin", "admin", cookies);
            // Fails at once unless the page method answers {"d":true}.
            Assert.Equal("{\"d\":true}", r.Body);
            return cookies;
        }

        static Reply PageMethod(string method, string json, CookieContainer cookies)
        {
            return Send("POST", "/EIPFREE/Default.aspx/" + method, json, cookies, false);
        }

        // The text of a resource key in the site's default culture (web.config BelnerenWeb DefaultCultureName).
        internal static string Resource(string key)
        {
            // Climbs from the test binary's folder until the folder holding Belneren.sln, the root
            // the site's sources are found under.
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, "Belneren.sln"))) dir = Path.GetDirectoryName(dir.TrimEnd('/', '\\'));
            string root = Path.Combine(dir, "028_BelnerenEngineSln", "src");
            var config = new XmlDocument();
            config.Load(Path.Combine(root, "web.config"));
            // The DefaultCultureName attribute chooses which Language/<culture>/Resource.xml is
            // read.
            string culture = config.SelectSingleNode("/configuration/BelnerenWeb/@DefaultCultureName").Value;
            var resource = new XmlDocument();
            resource.Load(Path.Combine(root, "Language", culture, "Resource.xml"));
            // Any child of Resource whose name attribute equals the key; its inner text is the
            // message.
            return resource.SelectSingleNode("/Resource/*[@name='" + key + "']").InnerText;
        }

        internal static string JsonMessage(string body)
        {
            // Takes the first "Message":"..." with escaped characters allowed, and Regex.Unescape
            // turns escapes such as \" back into text.
            Match m = Regex.Match(body, "\"Message\":\"((?:[^\"\\\\]|\\\\.)*)\"");
            Assert.True(m.Success, body);
            return Regex.Unescape(m.Groups[1].Value);
        }

        [Fact]
        public void StartReachesTheLoginAndWithoutLicenceTheActivationPage()
        {
            // Fresh cookies and followed redirects, so Url is where the chain ends.
            Reply r = Send("GET", "/", null, new CookieContainer(), true);
            Assert.Equal(200, r.Status);
            Assert.Equal("/gen/activate.aspx", r.Url.ToLowerInvariant());
        }

        [Fact]
        public void LoginInSystemWithTheSeededAdminSetsTheLoginCookie()
        {
            var cookies = new CookieContainer();
            Reply r = LoginInSystem("admin", "admin", cookies);
            Assert.Equal(200, r.Status);
            Assert.Equal("{\"d\":true}", r.Body);
            string names = "";
            // Names are joined as "a;b;" so the pattern can anchor on a whole name; either
            // .ASPXAUTH or .MONOAUTH is accepted.
            foreach (Cookie c in cookies.GetCookies(new Uri(Site + "/"))) names += c.Name + ";";
            Assert.Matches("(^|;)\\.(ASPX|MONO)AUTH;", names);
        }

        [Fact]
        public void WrongPasswordGivesTheLoginError()
        {
            var cookies = new CookieContainer();
            Reply r = LoginInSystem("admin", "not-the-password", cookies);
            // A refused login answers 500 with a JSON Message, which Send still returns as a
            // Reply.
            Assert.Equal(500, r.Status);
            Assert.Equal(Resource("Default_LoginError"), JsonMessage(r.Body));
            // No authentication cookie may be left behind by the failed attempt.
            Assert.DoesNotMatch("\\.(ASPX|MONO)AUTH", cookies.GetCookieHeader(new Uri(Site + "/")));
        }

        [Fact]
        public void EmptyUserIsRefused()
        {
            var cookies = new CookieContainer();
            Reply r = LoginInSystem("", "", cookies);
            Assert.Equal(500, r.Status);
            Assert.Equal(Resource("Default_LoginError"), JsonMessage(r.Body));
        }

        [Fact]
        public void DesktopShowsTheModulesOfTheUsersRights()
        {
            Reply r = Send("GET", "/EIPFREE/Default.aspx", null, LoggedIn(), false);
            Assert.Equal(200, r.Status);
            Assert.Contains("id=\"mod_POP\"", r.Body);
            Assert.Contains("locationSys(&#39;POP&#39;)", r.Body);
            // the designer module is the manager's (belneren) only
            Assert.DoesNotContain("id=\"mod_GEN\"", r.Body);
        }

        [Fact]
        public void ModuleListsItsProgramsAndMenuGroups()
        {
            Reply r = PageMethod("getMenus", "{\"pid\":\"POP\",\"tbName\":\"apmenu\",\"apMenuCode\":\"\"}", LoggedIn());
            Assert.Equal(200, r.Status);
            // The menu HTML comes back as an escaped JSON string and is unescaped before matching.
            string html = Regex.Unescape(r.Body);
            Assert.Contains("loadpg('../common/pghandle1.aspx','pop010101'", html);
            Assert.Contains("loadpg('../common/pghandle1.aspx','pop010102'", html);
            Assert.Contains("__@@__@@__", html);
            Assert.Contains("clickSubMenu('POP','01')", html);
        }

        [Fact]
        public void ShortcutIsSetAndRemoved()
        {
            CookieContainer cookies = LoggedIn();
            Assert.Equal(200, PageMethod("setShortCut", "{\"pgid\":\"pop010102\",\"tabId\":\"\"}", cookies).Status);
            Assert.Contains("id=\"sc_pop010102\"", Send("GET", "/EIPFREE/Default.aspx", null, cookies, false).Body);
            Assert.Equal(200, PageMethod("delShortCut", "{\"pgid\":\"pop010102\",\"tabId\":\"\"}", cookies).Status);
            Assert.DoesNotContain("id=\"sc_pop010102\"", Send("GET", "/EIPFREE/Default.aspx", null, cookies, false).Body);
        }

        [Fact]
        public void LogoutEndsTheLogin()
        {
            CookieContainer cookies = LoggedIn();
            // The Cookie header of the login, as "name=value; name=value", kept before logging
            // out.
            string ticket = cookies.GetCookieHeader(new Uri(Site + "/"));
            Reply r = Send("GET", "/EIPFREE/Logout.aspx", null, cookies, false);
            Assert.Equal(200, r.Status);
            Assert.Contains("Login.aspx?apid=", r.Body);
            // even the ticket sent before the logout no longer opens the desktop
            var old = new CookieContainer();
            // SetCookies takes comma-separated cookies, so the header's "; " separators become
            // commas.
            old.SetCookies(new Uri(Site + "/"), ticket.Replace("; ", ","));
            Reply after = Send("GET", "/EIPFREE/Default.aspx", null, old, false);
            // With redirects not followed, a refused ticket shows as 302 instead of the desktop
            // page.
            Assert.Equal(302, after.Status);
        }
    }
}
