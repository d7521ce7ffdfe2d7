using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.S1;
using Belneren.Tests.WorkFlow;
using Xunit;

namespace Belneren.Tests.M2
{
    // Issue #27 (M2), ACT and INC: the programs opened from the EIPFREE menu through their container, on
    // the running site behind the login as the seeded admin (company 01), each with keys of its own run.
    public class BalancesAndOffsetsTests : ModulePageTests
    {
        // The frames of a program of the module's menu group as its container frames them: name -> path.
        Dictionary<string, string> Frames(string pid, string menuCode, string pgid)
        {
            string menu = Regex.Unescape(EipFreePortalTests.Send("POST", "/EIPFREE/Default.aspx/getMenus",
                "{\"pid\":\"" + pid + "\",\"tbName\":\"apmodel\",\"apMenuCode\":\"" + menuCode + "\"}", cookies, false).Body);
            Match link = Regex.Match(menu, "loadpg\\('\\.\\./common/([^']*)','" + pgid + "'");
            Assert.True(link.Success, menu);
            var frames = new Dictionary<string, string>();
            foreach (Match m in Regex.Matches(Get("/common/" + link.Groups[1].Value + "?pgid=" + pgid), "<iframe name=\"([^\"]*)\" id=\"[^\"]*\" src=\"\\.\\.([^\"]*)\""))
                frames[m.Groups[1].Value] = HttpUtility.HtmlDecode(m.Groups[2].Value);
            return frames;
        }

        // An account found in the head form hands itself on to the body grid (iMasterFormToolBar.LoadBody),
        // which lists its balances by month and department.
        [Fact]
        public void AccountOpenedInTheHeadShowsItsBalancesByMonthInTheBody()
        {
            string course = "B" + run;
            ApprovalTests.Sql("insert into actcourseh (compid, courseid, name) values ('01', '" + course + "', 'Balances " + run + "')");
            ApprovalTests.Sql("insert into actmainb (compid, courseid, yymm, deptid, deval, crval) values ('01', '" + course + "', '2026/10', 'D1', 100, 40), ('01', '" + course + "', '2026/11', 'D2', 70, 20)");
            Dictionary<string, string> frames = Frames("ACT", "02", "act010220");

            string grid = frames["headgrid"];
            Match head = Regex.Match(Click(grid, Get(grid), "Query", "courseid", course, "endcourseid", course), "href=\"(act010220f\\.aspx\\?[^\"]*)\"");
            Assert.True(head.Success, course);
            string form = Get("/ACT/" + HttpUtility.HtmlDecode(head.Groups[1].Value));
            Assert.Equal("Balances " + run, Value(form, "name"));
            Match body = Regex.Match(form, "getElementById\\('bodygrid'\\);if\\(f\\)\\{f\\.src='([^']*)'");
            Assert.True(body.Success, form);

            string html = Get("/ACT/" + body.Groups[1].Value);
            Assert.Contains("href=\"act010220bf.aspx?compid=01&amp;courseid=" + course + "&amp;yymm=2026/10&amp;deptid=D1\"", html);
            Assert.Contains("href=\"act010220bf.aspx?compid=01&amp;courseid=" + course + "&amp;yymm=2026/11&amp;deptid=D2\"", html);
        }
    }
}
