/*
 * Drives the tablet desktop over HTTP with the cookies of a login: a GET of MainMenu.aspx returns
 * the page with its modules and shortcuts, and PageMethod posts JSON to its page methods, whose
 * answers come wrapped in the "d" property of ASP.NET page methods.
 */
using System;
using System.Net;
using System.Text.RegularExpressions;
using Xunit;
using static Belneren.Tests.EIPFREE.EipFreePortalTests;

namespace Belneren.Tests.EIPPAD
{
    // The tablet desktop /EIPPAD/MainMenu.aspx (006) behind the EIPFREE login: the modules of the
    // user's rights, the menus of a module and the shortcuts (apfavorates).
    public class EipPadDesktopTests
    {
        static Reply PageMethod(string method, string json, CookieContainer cookies)
        {
            return Send("POST", "/EIPPAD/MainMenu.aspx/" + method, json, cookies, false);
        }

        [Fact]
        public void DesktopShowsTheModulesAndTheirMenus()
        {
            CookieContainer cookies = LoggedIn();
            Reply r = Send("GET", "/EIPPAD/MainMenu.aspx", null, cookies, false);
            Assert.Equal(200, r.Status);
            Assert.Contains("id=\"mod_ACT\"", r.Body);
            Reply m = PageMethod("getMenus", "{\"pid\":\"ACT\",\"tbName\":\"apmenu\"}", cookies);
            // The JSON answer escapes characters of the menu markup, so it is unescaped before the
            // loadpg link is looked for.
            Assert.Contains("loadpg('../common/", Regex.Unescape(m.Body));
        }

        [Fact]
        public void ShortcutIsAddedAndRemoved()
        {
            CookieContainer cookies = LoggedIn();
            // The pgid goes in lower case, yet the shortcut's id on the desktop is upper case.
            Assert.Equal("{\"d\":null}", PageMethod("setShortCut", "{\"pgid\":\"act010101\"}", cookies).Body);
            Assert.Contains("id=\"sc_ACT010101\"", Send("GET", "/EIPPAD/MainMenu.aspx", null, cookies, false).Body);
            Assert.Equal("{\"d\":null}", PageMethod("delShortCut", "{\"pgid\":\"act010101\"}", cookies).Body);
            Assert.DoesNotContain("id=\"sc_ACT010101\"", Send("GET", "/EIPPAD/MainMenu.aspx", null, cookies, false).Body);
        }
    }
}
