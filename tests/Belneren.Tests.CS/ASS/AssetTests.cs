using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.ASS
{
    // The fixed-asset pages of /ASS/ (002) on the running site, opened by their own URL behind the login
    // as the seeded admin (company 01, role ADMIN with the rights of the ASS programs). Each test posts
    // back through the page's toolbar as its buttons do (__doPostBack('btn', tag)).
    public class AssetTests : ModulePageTests
    {
        // Saves an asset of company 01 through ass0102f and returns the reply.
        string SaveAsset(string meansid, string name, params string[] more)
        {
            const string form = "/ASS/ass0102f.aspx?npg=newload";
            var fields = new System.Collections.Generic.List<string> {
                "compid", "01", "meansid", meansid, "meansname", name, "spec", "S", "qty", "1", "purchasedate", "2026/01/15",
                "codeuni", "01", "codeasv", "01", "deptid", "", "codeasw", "01", "codeasc", "01", "memo", run };
            for (int i = 0; i < more.Length; i += 2)
            {
                int at = fields.IndexOf(more[i]);
                if (at >= 0) fields[at + 1] = more[i + 1]; else fields.AddRange(new[] { more[i], more[i + 1] });
            }
            return Click(form, Get(form), "Save", fields.ToArray());
        }

        [Fact]
        public void AssetIsSavedListedAndADuplicateIsRefused()
        {
            string means = "M" + run;
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(SaveAsset(means, "Desk " + run)));
            Assert.Equal(EipFreePortalTests.Resource("RecordExists"), Alert(SaveAsset(means, "Again")));

            // the list finds it by a part of its name and links it to its form, which reads it back
            const string grid = "/ASS/ass0102g.aspx";
            string html = Click(grid, Get(grid), "Query", "meansid", "", "endmeansid", "", "meansname", "esk " + run);
            Assert.Contains("href=\"ass0102f.aspx?compid=01&amp;meansid=" + means + "\"", html);
            html = Get("/ASS/ass0102f.aspx?compid=01&meansid=" + means);
            Assert.Equal("Desk " + run, Value(html, "meansname"));
            Assert.Contains("id=\"codeuni_Text\" value=\"台(01)\"", html);
        }
            // Lines of an edit grid as its client script leaves them in Grid1_Data (new rows of key, name).
        static string Lines(string key, string name, params string[] rows)
        {
            var s = new StringBuilder("[");
            for (int i = 0; i < rows.Length; i += 2)
                s.Append((i > 0 ? "," : "") + "{\"RowState\":\"RowState.Add\",\"Values\":{\"" + key + "\":\"" + rows[i] + "\",\"" + name + "\":\"" + rows[i + 1] + "\"}}");
            return s.Append("]").ToString();
        }

        [Fact]
        public void ClassIsSavedWithItsMiddleClassesAndTheTreeShowsThem()
        {
            const string form = "/ASS/ass0108f.aspx?npg=newload";
            string top = "H" + run;
            string html = Click(form, Get(form), "Save", "classhid", top, "classhname", "Office " + run,
                                "Grid1_Data", Lines("classmid", "classmname", "M1", "Chairs", "M2", "Desks"));
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            // the tree page's method: the top class with its 2 middle classes, then the middle classes
            // linked to their own form
            string json = "{\"path\":\"~/|" + top + "|" + top + "\"}";
            string tree = EipFreePortalTests.Send("POST", "/ASS/ass0108g.aspx/getServerResponse", json, cookies, false).Body;
            Assert.Contains("^" + top + "{2{" + top + "/Office " + run + "{ass0108f.aspx?classhid=" + top, tree);
            json = "{\"path\":\"" + top + "||\"}";
            tree = EipFreePortalTests.Send("POST", "/ASS/ass0108g.aspx/getServerResponse", json, cookies, false).Body;
            Assert.Contains("^" + top + "}M2{0{M2/Desks{ass0108sf.aspx?classhid=" + top + "&classmid=M2", tree);
            Assert.Equal("Office " + run, Value(Get("/ASS/ass0108f.aspx?classhid=" + top), "classhname"));
        }
            // Saves a value record of the asset through ass0201f and returns the number it was saved under.
        string SaveRecord(string meansid, string amount)
        {
            const string form = "/ASS/ass0201f.aspx?npg=newload";
            string html = Get(form);
            html = Click(form, html, "Save", "compid", "01", "hid", Value(html, "hid"), "ddate", "2026/02/01", "codeasr", "01",
                         "meansid", meansid, "deptid", "", "amount", amount, "codetx", "01", "taxrate", "0.05", "taxvalue", "0",
                         "memo", run, "scredit", "0");
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            return Value(html, "hid");
        }

        [Fact]
        public void ValueRecordsOfAnAssetTakeTheNextNumbersAndAreListed()
        {
            string means = "R" + run;
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(SaveAsset(means, "Lathe " + run)));
            string first = SaveRecord(means, "1000"), second = SaveRecord(means, "250");
            Assert.StartsWith("AR", first);
            Assert.NotEqual(first, second);

            const string grid = "/ASS/ass0201g.aspx";
            string html = Click(grid, Get(grid), "Query", "hid", first, "endhid", second, "ddate", "", "endddate", "", "codeasr", "");
            Assert.Contains("href=\"ass0201f.aspx?compid=01&amp;hid=" + second + "\"", html);
            Assert.Contains("Lathe " + run, html);
            Assert.Equal("250.00", Value(Get("/ASS/ass0201f.aspx?compid=01&hid=" + second), "amount"));
        }
            [Fact]
        public void HandOverIsSavedListedAndShowsBothPlaces()
        {
            string means = "T" + run;
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(SaveAsset(means, "Printer " + run)));
            const string form = "/ASS/ass0204f.aspx?npg=newload";
            string html = Get(form);
            html = Click(form, html, "Save", "compid", "01", "hid", Value(html, "hid"), "ddate", "2026/03/01", "empid", "admin",
                         "meansid", means, "odeptid", "", "ddeptid", "", "ocodeasw", "01", "dcodeasw", "02", "memo", run);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            string hid = Value(html, "hid");
            Assert.StartsWith("AT", hid);

            const string grid = "/ASS/ass0204g.aspx";
            html = Click(grid, Get(grid), "Query", "HidFrom", "", "endhid", "", "meansid", means, "endmeansid", means,
                         "ddate", "", "endddate", "", "empid", "");
            Assert.Contains("href=\"ass0204f.aspx?compid=01&amp;hid=" + hid + "\"", html);
            Assert.Contains("Printer " + run, html);

            // each place is shown by its own name
            html = Get("/ASS/ass0204f.aspx?compid=01&hid=" + hid);
            Assert.Contains("id=\"ocodeasw_Text\" value=\"總公司\"", html);
            Assert.Contains("id=\"dcodeasw_Text\" value=\"倉庫\"", html);
        }
            [Fact]
        public void MonthlyDepreciationSpreadsTheCostOverTheUsefulLife()
        {
            string means = "D" + run, idle = "E" + run;
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(SaveAsset(means, "Van " + run,
                "purchaseamt", "12000", "usefixed", "1", "begdismonth", "2026/01")));
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(SaveAsset(idle, "Idle " + run,
                "purchaseamt", "500", "usefixed", "0", "begdismonth", "2026/01")));

            // run twice for March: 3 months of 1000 each, the same figures the second time
            const string batch = "/ASS/ass0203.aspx";
            Click(batch, Get(batch), "Execute", "YearMonth", "2026/03");
            string html = Click(batch, Get(batch), "Execute", "YearMonth", "2026/03");
            Assert.Matches(">" + means + "</td><td[^>]*>Van " + run + "</td><td[^>]*>2026/01</td><td[^>]*>12000.00</td><td[^>]*>1000.00</td><td[^>]*>3000.00</td><td[^>]*>9000.00</td>", html);
            Assert.DoesNotContain(idle, html);
            Assert.Contains("id=\"netvalue\" type=\"hidden\" value=\"9000.00\"", Get("/ASS/ass0102f.aspx?compid=01&meansid=" + means));
        }
            [Fact]
        public void ImprovementIsSavedUnderItsAssetAndListed()
        {
            string means = "I" + run;
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(SaveAsset(means, "Roof " + run, "purchaseamt", "8000")));
            string html = Get("/ASS/ass0104f.aspx?compid=01&meansid=" + means);
            Assert.Equal("Roof " + run, Value(html, "meansname"));
            Assert.Matches("<option selected=\"selected\" value=\"01\">台</option>", html);

            string form = "/ASS/ass0104bf.aspx?npg=newload&compid=01&meansid=" + means;
            html = Get(form);
            Assert.Matches("<option selected=\"selected\" value=\"01\">改良</option>", html);
            html = Click(form, html, "Save", "compid", "01", "meansid", means, "bodyno", "", "mntfixhid", "NEW", "codeasi", "01",
                         "purchasedate", "2026/04/01", "purchaseamt", "600", "usefixed", "2", "useperiod", "0", "overmeasure", "0",
                         "begdismonth", "2026/04", "enddismonth", "", "perioddis", "0", "cumulatedis", "0", "netvalue", "600", "memo", run);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            html = Get("/ASS/ass0104bg.aspx?compid=01&meansid=" + means);
            // the line got its number from the table's serial (the form's bodyno is hidden)
            string line = Regex.Match(html, "href=\"ass0104bf\\.aspx\\?(compid=01&amp;meansid=" + means + "&amp;bodyno=\\d+)\"").Groups[1].Value;
            Assert.True(line != "", html);
            Assert.Contains("改良", html);
            Assert.Equal("600.00", Value(Get("/ASS/ass0104bf.aspx?" + line.Replace("&amp;", "&")), "purchaseamt"));
        }

        // An asset bought on a day of its own, with a value record and a hand-over of that day, saved once
        // for the report tests: { asset, value record, hand-over, day } (the reports by date list 20 rows
        // a page, so the day is one that earlier runs did not use).
        static readonly Lazy<string[]> Reported = new Lazy<string[]>(() =>
        {
            var t = new AssetTests();
            string means = "Q" + t.run;
            var random = new Random(Guid.NewGuid().GetHashCode());
            string day = new DateTime(2100 + random.Next(800), 1 + random.Next(12), 1 + random.Next(28)).ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(t.SaveAsset(means, "Scanner " + t.run, "purchasedate", day)));
            const string record = "/ASS/ass0201f.aspx?npg=newload";
            string html = t.Get(record);
            html = t.Click(record, html, "Save", "compid", "01", "hid", Value(html, "hid"), "ddate", day, "codeasr", "01",
                           "meansid", means, "amount", "70", "taxrate", "0", "taxvalue", "0", "memo", t.run);
            string hid = Value(html, "hid");
            const string handover = "/ASS/ass0204f.aspx?npg=newload";
            html = t.Get(handover);
            html = t.Click(handover, html, "Save", "compid", "01", "hid", Value(html, "hid"), "ddate", day, "empid", "admin",
                           "meansid", means, "ocodeasw", "01", "dcodeasw", "02", "memo", t.run);
            return new[] { means, hid, Value(html, "hid"), day };
        });

        // Each report page run with its filters ({0} the asset, {1} its value record, {2} its hand-over, {3} the day)
        // shows the asset (0), the record (1) or the hand-over (2) in a cell of the report.
        [Theory]
        [InlineData("ass0301", 0, "codeasc=01&begmeansid={0}&endmeansid={0}")]
        [InlineData("ass0302", 0, "incodeasc=01&begmeansid={0}&endmeansid={0}")]
        [InlineData("ass0303", 0, "inpurchasedate={3}&endinpurchasedate={3}")]
        [InlineData("ass0304", 0, "date={3}&enddate={3}")]
        [InlineData("ass0306", 0, "inmeansid={0}&endinmeansid={0}&inmeansname=Scanner&indate=&endindate=")]
        [InlineData("ass0307", 0, "begmeansid={0}&endmeansid={0}&inmeansname=Scanner")]
        [InlineData("ass0308", 2, "hid={2}&endhid={2}&begmeansid=&endmeansid=&ddate=&endddate=")]
        [InlineData("ass0309", 0, "meansid={0}&endmeansid={0}")]
        [InlineData("ass0310", 1, "ddate=&endddate=&meansid={0}&endmeansid={0}")]
        [InlineData("ass0311", 0, "meansid={0}&endmeansid={0}")]
        [InlineData("ass0401", 1, "inddate={3}&endinddate={3}")]
        [InlineData("ass0403", 2, "inddate={3}&endinddate={3}")]
        public void ReportShowsTheAsset(string report, int shows, string filter)
        {
            string[] d = Reported.Value;
            var fields = new System.Collections.Generic.List<string>();
            foreach (string pair in string.Format(filter, d).Split('&'))
            {
                fields.Add(pair.Split('=')[0]);
                fields.Add(pair.Split('=')[1]);
            }
            string page = "/ASS/" + report + ".aspx";
            string html = Click(page, Get(page), "Query", fields.ToArray());
            Assert.Contains("<td>" + d[shows] + "</td>", html);
        }
    }
}
