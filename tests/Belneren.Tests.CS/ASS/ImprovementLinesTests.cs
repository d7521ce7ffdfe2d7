using System.Text.RegularExpressions;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.ASS
{
    // The improvements of an asset (ass0104) from the EIPFREE menu through its container, as a user
    // walks them: the list opens an asset in the head, the head hands it on to the body frames, lines are added,
    // listed, opened from the grid's link and edited; each line save reloads the head, which hands the asset on again.
    public class ImprovementLinesTests : ModulePageTests
    {
        // the list's link opens the asset in the headform frame; the head shows it
        string OpenInHead(System.Collections.Generic.Dictionary<string, string> frames, string means)
        {
            string list = Click(frames["headgrid"], Get(frames["headgrid"]), "Query", "meansid", means, "endmeansid", means);
            Match link = Regex.Match(list, "href=\"(ass0104f\\.aspx\\?compid=01&amp;meansid=" + means + ")\" target=\"headform\"");
            Assert.True(link.Success, list);
            string head = "/ASS/" + link.Groups[1].Value.Replace("&amp;", "&");
            Assert.Equal("Roof " + means, Value(Get(head), "meansname"));
            return head;
        }

        static string Hidden(string html, string id)
        {
            return Regex.Match(html, "id=\"" + id + "\" type=\"hidden\"(?: value=\"([^\"]*)\")?").Groups[1].Value;
        }

        // the line form's Save with the fields as the browser posts them (the hidden ones as the page rendered them)
        string Save(string path, string html, string memo)
        {
            return Click(path, html, "Save", "compid", Hidden(html, "compid"), "meansid", Hidden(html, "meansid"), "bodyno", Hidden(html, "bodyno"),
                "mntfixhid", Hidden(html, "mntfixhid"), "codeasi", "01", "purchasedate", "2026/04/01", "purchaseamt", "600", "memo", memo);
        }

        [Fact]
        public void TwoImprovementLinesAreAddedListedAndOneIsEdited()
        {
            string means = "V" + run, other = "U" + run;
            var assets = Frames("ASS", "01", "ass0102");
            foreach (string m in new[] { means, other })
                Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(assets["headform"], Get(assets["headform"]), "Save",
                    "compid", "01", "meansid", m, "meansname", "Roof " + m, "qty", "1", "purchasedate", "2026/01/15", "codeasc", "01")));

            var frames = Frames("ASS", "01", "ass0104");
            // a line saved before an asset is opened has no asset: the page says so
            Assert.Equal("違反非空！", Alert(Save(frames["bodyform"], Get(frames["bodyform"]), "none")));

            string head = OpenInHead(frames, means);
            string[] body = Body(head);
            foreach (string memo in new[] { "first " + run, "second " + run })
            {
                string blank = Get(body[0]), saved = Save(body[0], blank, memo);
                Assert.Equal(means, Hidden(blank, "meansid"));
                Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(saved));
                // the saved line reloads the head frame, which hands the asset on to the body frames again
                Assert.Contains("parent.frames['headform'].location.href=parent.frames['headform'].location.href", saved);
                Assert.Equal(body, Body(head));
            }

            string grid = Get(body[1]);
            MatchCollection lines = Regex.Matches(grid, "href=\"(ass0104bf\\.aspx\\?compid=01&amp;meansid=" + means + "&amp;bodyno=\\d+)\" target=\"bodyform\"");
            Assert.True(lines.Count == 2 && lines[0].Value != lines[1].Value, grid);
            Assert.Contains("first " + run, grid);

            string line = "/ASS/" + lines[1].Groups[1].Value.Replace("&amp;", "&"), form = Get(line);
            Assert.Equal("second " + run, Value(form, "memo"));
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Save(line, form, "edited " + run)));
            grid = Get(body[1]);
            Assert.Contains("edited " + run, grid);
            Assert.DoesNotContain("second " + run, grid);

            Assert.DoesNotContain("ass0104bf.aspx?", Get(Body(OpenInHead(frames, other))[1]));
        }
    }
}
