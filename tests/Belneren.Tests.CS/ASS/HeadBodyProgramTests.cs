using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Belneren.Tests.WorkFlow;
using Xunit;

namespace Belneren.Tests.ASS
{
    // Head–body programs (ass0102, ass0104, act010220) from the EIPFREE menu through their container, as a
    // browser runs them: a link opens in the frame its target names, and a head reload (the body form's RefreshHead)
    // reloads the headform frame at the address it holds, whose LoadBody points the body frames at its record.
    public class HeadBodyProgramTests : ModulePageTests
    {
        // the address a grid's link to the page opens, and the frame it names
        static string Link(string folder, string html, string page, string key, string target)
        {
            Match m = Regex.Match(html, "href=\"(" + page + "\\.aspx\\?[^\"]*" + key + "[^\"]*)\" target=\"" + target + "\"");
            Assert.True(m.Success, html);
            return "/" + folder + "/" + HttpUtility.HtmlDecode(m.Groups[1].Value);
        }

        // a saved asset, opened from the list (headgrid) in the headform frame
        string Asset(Dictionary<string, string> frames, string page, string means)
        {
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(frames["headform"], Get(frames["headform"]), "Save",
                "compid", "01", "meansid", means, "meansname", "Desk " + means, "qty", "1", "purchasedate", "2026/01/15", "codeasc", "01")));
            return Link("ASS", Click(frames["headgrid"], Get(frames["headgrid"]), "Query", "meansid", means, "endmeansid", means), page, means, "headform");
        }

        // the body form's button reloads the head frame (no redirect, which would drop the head's keys and its script)
        const string HeadReload = "parent.frames['headform'].location.href=parent.frames['headform'].location.href;}";

        [Fact]
        public void ListLinksOpenTheHeadFrameAndLineLinksTheBodyForm()
        {
            string means = "T" + run, course = "T" + run;
            string head = Asset(Frames("ASS", "01", "ass0102"), "ass0102f", means);
            string[] body = Body(head);
            Assert.Equal("/ASS/ass0102bf.aspx?npg=newload&compid=01&meansid=" + means, body[0]);
            string saved = Click(body[0], Get(body[0]), "Save", "compid", "01", "meansid", means, "bodyno", "1", "codeasw", "01", "codeasc", "01");
            Assert.Contains(HeadReload, saved);
            // the reloaded head (the frame holds the list link's address) points the body frames at the asset again
            Assert.Equal(body, Body(head));
            Link("ASS", Get(body[1]), "ass0102bf", "meansid=" + means + "&amp;bodyno=1", "bodyform");

            ApprovalTests.Sql("insert into actcourseh (compid, courseid, name) values ('01', '" + course + "', 'Links " + run + "')");
            ApprovalTests.Sql("insert into actmainb (compid, courseid, yymm, deptid, deval, crval) values ('01', '" + course + "', '2026/10', 'D1', 100, 40)");
            var frames = Frames("ACT", "02", "act010220");
            head = Link("ACT", Click(frames["headgrid"], Get(frames["headgrid"]), "Query", "courseid", course, "endcourseid", course), "act010220f", course, "headform");
            Link("ACT", Get(Body(head)[1]), "act010220bf", "courseid=" + course, "bodyform");
        }

        [Fact]
        public void NewAndDeleteInALineFormKeepTheHeadAndRefreshTheLines()
        {
            string means = "N" + run;
            string head = Asset(Frames("ASS", "01", "ass0102"), "ass0102f", means);
            string[] body = Body(head);
            foreach (string no in new[] { "1", "2" })
                Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(body[0], Get(body[0]), "Save",
                    "compid", "01", "meansid", means, "bodyno", no, "codeasw", "01", "codeasc", "01")));

            // New on a line opened from the grid: the head reload opens the blank form of the same asset, whose line saves there
            string first = Link("ASS", Get(body[1]), "ass0102bf", "bodyno=1", "bodyform");
            Assert.Contains(HeadReload, Click(first, Get(first), "New"));
            Assert.Equal(body, Body(head));
            string blank = Get(body[0]);
            Assert.Contains("id=\"meansid\" type=\"hidden\" value=\"" + means + "\"", blank);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(body[0], blank, "Save",
                "compid", "01", "meansid", means, "bodyno", "3", "codeasw", "01", "codeasc", "01")));

            // Delete: the head reload lists the lines left
            string second = Link("ASS", Get(body[1]), "ass0102bf", "bodyno=2", "bodyform");
            Assert.Contains(HeadReload, Click(second, Get(second), "Del", "compid", "01", "meansid", means, "bodyno", "2"));
            Assert.Equal(body, Body(head));
            string lines = Get(body[1]);
            Assert.Contains("bodyno=1\"", lines);
            Assert.Contains("bodyno=3\"", lines);
            Assert.DoesNotContain("bodyno=2\"", lines);

            // act010220: the balance line form under an account, its New and Delete
            string course = "N" + run;
            ApprovalTests.Sql("insert into actcourseh (compid, courseid, name) values ('01', '" + course + "', 'Lines " + run + "')");
            ApprovalTests.Sql("insert into actmainb (compid, courseid, yymm, deptid, deval, crval) values ('01', '" + course + "', '2026/10', 'D1', 100, 40), ('01', '" + course + "', '2026/11', 'D2', 70, 20)");
            var frames = Frames("ACT", "02", "act010220");
            head = Link("ACT", Click(frames["headgrid"], Get(frames["headgrid"]), "Query", "courseid", course, "endcourseid", course), "act010220f", course, "headform");
            body = Body(head);
            string balance = Link("ACT", Get(body[1]), "act010220bf", "yymm=2026/10", "bodyform");
            Assert.Contains(HeadReload, Click(balance, Get(balance), "New"));
            Assert.Equal(course, Value(Get(Body(head)[0]), "courseid"));
            Assert.Contains(HeadReload, Click(balance, Get(balance), "Del", "compid", "01", "courseid", course, "deptid", "D1", "yymm", "2026/10"));
            lines = Get(Body(head)[1]);
            Assert.DoesNotContain("yymm=2026/10", lines);
            Assert.Contains("yymm=2026/11", lines);
        }

        [Fact]
        public void ImprovementLineSavesAndReadsBackItsDepreciationMonths()
        {
            string means = "M" + run;
            string head = Asset(Frames("ASS", "01", "ass0104"), "ass0104f", means);
            string[] body = Body(head);
            string blank = Get(body[0]);
            Assert.Contains("maxlength=\"7\"", Regex.Match(blank, "<input [^>]*id=\"begdismonth\"[^>]*>").Value);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(body[0], blank, "Save", "compid", "01", "meansid", means,
                "mntfixhid", "NEW", "codeasi", "01", "purchasedate", "2026/04/01", "purchaseamt", "600", "begdismonth", "2026/04", "enddismonth", "2027/03")));
            string line = Get(Link("ASS", Get(body[1]), "ass0104bf", "meansid=" + means, "bodyform"));
            Assert.Equal("2026/04", Value(line, "begdismonth"));
            Assert.Equal("2027/03", Value(line, "enddismonth"));
        }
    }
}
