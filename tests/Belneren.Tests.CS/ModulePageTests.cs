using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests
{
    // What the module page tests share: the pages of a module on the running site, opened by their own
    // URL behind the login as the seeded admin, posted back as their controls do (__doPostBack).
    public abstract class ModulePageTests
    {
        protected readonly CookieContainer cookies = EipFreePortalTests.LoggedIn();
        // Keys of this run, so that the rows of earlier runs do not meet them.
        protected readonly string run = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant();

        protected string Get(string path)
        {
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("GET", path, null, cookies, false);
            Assert.True(r.Status == 200, r.Body);
            return r.Body;
        }

        // Posts the page back with its view state and the given fields; target/argument = the control
        // and its tag (the toolbar: "btn" and the button's tag).
        protected string Post(string path, string html, string target, string argument, params string[] fields)
        {
            var form = new StringBuilder("__EVENTTARGET=" + target + "&__EVENTARGUMENT=" + argument);
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"(__\\w+)\" id=\"__\\w+\" value=\"([^\"]*)\""))
                if (!m.Groups[1].Value.StartsWith("__EVENT"))
                    form.Append("&" + m.Groups[1].Value + "=" + HttpUtility.UrlEncode(HttpUtility.HtmlDecode(m.Groups[2].Value)));
            for (int i = 0; i < fields.Length; i += 2)
                form.Append("&" + fields[i] + "=" + HttpUtility.UrlEncode(fields[i + 1]));
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("POST", path, form.ToString(), cookies, false, "application/x-www-form-urlencoded");
            Assert.True(r.Status == 200, r.Body);
            return r.Body;
        }

        protected string Click(string path, string html, string button, params string[] fields)
        {
            return Post(path, html, "btn", button, fields);
        }

        // The frames of a program of the module's menu group as its container frames them: name -> path.
        protected System.Collections.Generic.Dictionary<string, string> Frames(string pid, string menuCode, string pgid)
        {
            string menu = Regex.Unescape(EipFreePortalTests.Send("POST", "/EIPFREE/Default.aspx/getMenus",
                "{\"pid\":\"" + pid + "\",\"tbName\":\"apmodel\",\"apMenuCode\":\"" + menuCode + "\"}", cookies, false).Body);
            Match link = Regex.Match(menu, "loadpg\\('\\.\\./common/([^']*)','" + pgid + "'");
            Assert.True(link.Success, menu);
            var frames = new System.Collections.Generic.Dictionary<string, string>();
            foreach (Match m in Regex.Matches(Get("/common/" + link.Groups[1].Value + "?pgid=" + pgid), "<iframe name=\"([^\"]*)\" id=\"[^\"]*\" src=\"\\.\\.([^\"]*)\""))
                frames[m.Groups[1].Value] = HttpUtility.HtmlDecode(m.Groups[2].Value);
            return frames;
        }

        // the addresses a head page gives its body frames (iMasterFormToolBar.LoadBody): { bodyform, bodygrid }
        protected string[] Body(string head)
        {
            string html = Get(head);
            return new[] { Regex.Match(html, "getElementById\\('bodyform'\\);if\\(f\\)\\{f\\.src='([^']*)'").Groups[1].Value,
                           Regex.Match(html, "getElementById\\('bodygrid'\\);if\\(f\\)\\{f\\.src='([^']*)'").Groups[1].Value };
        }

        protected static string Alert(string html)
        {
            Match m = Regex.Match(html, "alert\\('((?:[^'\\\\]|\\\\.)*)'\\)");
            return m.Success ? m.Groups[1].Value : "";
        }

        protected static string Value(string html, string id)
        {
            Match m = Regex.Match(html, "<input [^>]*value=\"([^\"]*)\"[^>]*id=\"" + id + "\"");
            Assert.True(m.Success, id);
            return m.Groups[1].Value;
        }
    }
}
