using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Belneren.Tests.WorkFlow;
using Xunit;

namespace Belneren.Tests.INC
{
    // The receipt/payment offsetting pages of /INC/ (014) on the running site, opened by their own URL
    // behind the login as the seeded admin (company 01, role ADMIN with the rights of the INC programs).
    // Each test posts back through the page's toolbar as its buttons do (__doPostBack('btn', tag)).
    public class IncomeTests : ModulePageTests
    {
        [Theory]
        [InlineData("INC010105", "re")]
        [InlineData("INC010107", "pa")]
        public void ItemTypeIsSavedListedAndADuplicateIsRefused(string program, string type)
        {
            string form = "/INC/" + program + "f.aspx?npg=newload";
            string hid = "T" + run;
            string html = Click(form, Get(form), "Save", "compid", "01", "type", type, "hid", hid, "name", "Cheque " + run,
                                "codeias", "01", "codeity", "1", "cdit", "0");
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            html = Click(form, Get(form), "Save", "compid", "01", "type", type, "hid", hid, "name", "Again", "codeias", "02",
                         "codeity", "0", "cdit", "1");
            Assert.Equal("紀錄已經存在", Alert(html));

            // the list of the company's items of this type links the item to its form
            string grid = "/INC/" + program + "g.aspx";
            html = Click(grid, Get(grid), "Query", "hid", hid, "endhid", hid);
            Assert.Contains("href=\"" + program + "f.aspx?compid=01&amp;", html);
            Assert.Contains("Cheque " + run, html);
            Assert.Equal("Cheque " + run, Value(Get("/INC/" + program + "f.aspx?compid=01&type=" + type + "&hid=" + hid), "name"));
        }

        // Company 01's source of receivables (kind EX, the export orders) is listed with its number kind's
        // name and opened in its form; a second source of the same kind is refused.
        [Fact]
        public void OffsetSourceIsListedOpenedAndADuplicateIsRefused()
        {
            const string grid = "/INC/INC010104g.aspx";
            string html = Click(grid, Get(grid), "Query", "hid", "EX", "endhid", "EX", "hname", "");
            Assert.Contains("href=\"INC010104f.aspx?hid=EX&amp;compid=01\"", html);
            Assert.Contains("外銷單", html);
            Assert.Equal("porexporth", Value(Get("/INC/INC010104f.aspx?hid=EX&compid=01"), "tablename"));

            const string form = "/INC/INC010104f.aspx?npg=newload";
            html = Get(form);
            html = Post(form, html, "codent", "", Inputs(html, "codent", "01"));
            html = Click(form, html, "Save", Inputs(html, "hid", "EX", "tablename", "porexporth " + run));
            Assert.Equal("紀錄已經存在", Alert(html));
        }

        [Fact]
        public void PrintLayoutIsSavedListedAndADuplicateIsRefused()
        {
            const string form = "/INC/INC010106f.aspx?npg=newload";
            string hid = "L" + run;
            string html = Click(form, Get(form), "Save", "compid", "01", "hid", hid, "pagesize", "A4", "rownum", "20", "prfont", "Serif " + run);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            html = Click(form, Get(form), "Save", "compid", "01", "hid", hid, "pagesize", "A5", "rownum", "10");
            Assert.Equal("紀錄已經存在", Alert(html));

            const string grid = "/INC/INC010106g.aspx";
            html = Click(grid, Get(grid), "Query", "compid", "01", "endcompid", "01", "hid", hid, "endhid", hid);
            Assert.Contains("Serif " + run, html);
            Assert.Equal("A4", Value(Get("/INC/INC010106f.aspx?compid=01&hid=" + hid), "pagesize"));
        }

        // Every input of the page as the browser posts it (text and hidden boxes, ticked check boxes),
        // then the given fields over them.
        internal static string[] Inputs(string html, params string[] fields)
        {
            var values = new System.Collections.Generic.List<string>();
            foreach (Match m in Regex.Matches(html, "<input [^>]*>"))
            {
                string tag = m.Value;
                Match name = Regex.Match(tag, "name=\"([^\"]*)\"");
                if (!name.Success || name.Groups[1].Value.StartsWith("__")) continue;
                bool box = Regex.IsMatch(tag, "type=\"(checkbox|radio)\"");
                if (box && !tag.Contains("checked")) continue;
                if (Regex.IsMatch(tag, "type=\"(submit|button|image)\"")) continue;
                Match value = Regex.Match(tag, "value=\"([^\"]*)\"");
                values.Add(name.Groups[1].Value);
                values.Add(box ? (value.Success ? HttpUtility.HtmlDecode(value.Groups[1].Value) : "on") : HttpUtility.HtmlDecode(value.Success ? value.Groups[1].Value : ""));
            }
            for (int i = 0; i < fields.Length; i += 2)
            {
                int at = values.IndexOf(fields[i]);
                if (at >= 0 && at % 2 == 0) values[at + 1] = fields[i + 1]; else { values.Add(fields[i]); values.Add(fields[i + 1]); }
            }
            return values.ToArray();
        }

        // This run's customer C<run> with its cheque K<run> of 1000 and its export order E<run> of 1500, still owed.
        void ReceiptCustomer()
        {
            ApprovalTests.Sql("insert into cust (compid, custid, shortname, empid) values ('01', 'C" + run + "', '客戶 " + run + "', 'admin')");
            ApprovalTests.Sql("insert into astrecchk (compid, recchkid, custid, chkval, scredit) values ('01', 'K" + run + "', 'C" + run + "', 1000, 0)");
            ApprovalTests.Sql("insert into porexporth (compid, hid, ddate, custid, amt, credit, scredit, ncredit, closed) values ('01', 'E" + run + "', '2026/11/05', 'C" + run + "', 1500, 1500, 0, 1500, '0')");
        }

        // This run's vendor V<run> with its open cheque P<run> of 800 paid to it and the asset M<run> of 800 it
        // sold (a payable source of kind '02'); returns V<run>.
        string PaymentVendor()
        {
            string vend = "V" + run;
            ApprovalTests.Sql("insert into vend (compid, vendid, shortname) values ('01', '" + vend + "', '廠商一')");
            ApprovalTests.Sql("insert into astpaychk (compid, paychkid, vendid, chkval, scredit) values ('01', 'P" + run + "', '" + vend + "', 800, 0)");
            ApprovalTests.Sql("insert into assmeans (compid, meansid, meansname, qty, purchasedate, vendid, purchaseamt) values ('01', 'M" + run + "', '影印機', 1, '2026/11/10', '" + vend + "', 800)");
            return vend;
        }

        // Offsets the cheque of 1000 of this run's customer C<run> against its export order E<run> (of 1500,
        // still owed; a saved offset uses both up) and returns the receipt's number; a save whose offset
        // amount does not match the total is refused.
        string SaveReceipt()
        {
            ReceiptCustomer();
            const string form = "/INC/INC010201f.aspx?npg=newload";
            string html = Get(form);
            Assert.StartsWith("OC", Value(html, "hid"));
            html = Post(form, html, "custid", "", Inputs(html, "custid", "C" + run, "ddate1", "2026/11/01", "ddate2", "2026/11/30"));
            Assert.Equal("K" + run, Value(html, "grid2_ctl02_recchkid"));
            Assert.Equal(1000m, decimal.Parse(Value(html, "total").Replace(",", "")));
            html = Post(form, html, "autobtn", "", Inputs(html, "autobtn", "autobtn"));
            Assert.Equal("E" + run, Value(html, "Grid1_ctl01_ordid1"));
            Assert.Equal(1000m, decimal.Parse(Value(html, "seltotal").Replace(",", "")));

            Assert.Equal("沖帳金額不符合!", Alert(Click(form, html, "Save", Inputs(html, "seltotal", "400"))));

            html = Click(form, html, "Save", Inputs(html));
            Assert.Equal("沖帳完成!", Alert(html));
            return Value(html, "hid");
        }

        // The receipt form with SaveReceipt's cheque and export order of this run's customer C<run>, both
        // offset by the auto button, not yet saved.
        string OffsetReceipt(string form)
        {
            ReceiptCustomer();
            string html = Get(form);
            html = Post(form, html, "custid", "", Inputs(html, "custid", "C" + run, "ddate1", "2026/11/01", "ddate2", "2026/11/30"));
            return Post(form, html, "autobtn", "", Inputs(html, "autobtn", "autobtn"));
        }

        // A save whose cheque item is over the cheque's remaining value is refused, and each refused save
        // gives its connection back: at most the pooled one that ran it last still shows the cheque's query.
        [Fact]
        public void ReceiptOverTheChequesRemainderIsRefusedAndGivesItsConnectionBack()
        {
            const string form = "/INC/INC010201f.aspx?npg=newload";
            string html = OffsetReceipt(form);
            for (int i = 0; i < 3; i++)
                Assert.Equal("支票K" + run + "超過未沖帳金額!", Alert(Click(form, html, "Save", Inputs(html, "grid2$ctl02$amt", "1500"))));
            Assert.InRange(Convert.ToInt64(ApprovalTests.Sql("select count(*) from pg_stat_activity where pid <> pg_backend_pid() and query like '%recchkid=''K" + run + "''%'")), 0, 1);
        }

        // A save whose ticked line has a blank offset amount is refused and leaves no part of the receipt stored.
        [Fact]
        public void ReceiptWithABlankLineAmountIsRefusedAndStoresNothing()
        {
            const string form = "/INC/INC010201f.aspx?npg=newload";
            string html = OffsetReceipt(form);
            Assert.Equal("資料輸入有誤", Alert(Click(form, html, "Save", Inputs(html, "Grid1$ctl01$scredit", ""))));
            Assert.Equal(0L, Convert.ToInt64(ApprovalTests.Sql("select count(*) from incorech where compid = '01' and custid = 'C" + run + "'")));
        }

        // A receipt offset is saved under a new OC number, listed, opened read-only with its lines and
        // items, and deleted with them.
        [Fact]
        public void ReceiptOffsetIsSavedListedAndDeletedAndAMismatchIsRefused()
        {
            string hid = SaveReceipt();

            const string grid = "/INC/INC010201g.aspx";
            string html = Click(grid, Get(grid), "Query", "begddate", "", "endddate", "", "begcustid", "C" + run, "endcustid", "C" + run, "empid", "");
            Assert.Contains("INC010201f.aspx?hid=" + hid + "&amp;compid=01", html);

            string saved = "/INC/INC010201f.aspx?hid=" + hid + "&compid=01";
            html = Get(saved);
            Assert.Equal("E" + run, Value(html, "Grid1_ctl01_ordid1"));
            Assert.Equal("K" + run, Value(html, "grid2_ctl02_recchkid"));
            html = Click(saved, html, "Delete", Inputs(html));
            html = Click(grid, Get(grid), "Query", "begddate", "", "endddate", "", "begcustid", "C" + run, "endcustid", "C" + run, "empid", "");
            Assert.DoesNotContain("hid=" + hid + "&amp;", html);
        }

        // This run's vendor V<run> has an open cheque of 800 paid to it (the total to offset) and owes the
        // asset M<run> it sold (800, a payable source of kind '02'; a saved offset uses both up); a save
        // whose offset amount does not match is refused, and the offset is saved under its own OP series
        // and shown by the three vendor reports.
        [Fact]
        public void PaymentOffsetIsSavedAndShownByTheVendorReportsAndAMismatchIsRefused()
        {
            string vend = PaymentVendor();
            const string form = "/INC/INC010202f.aspx?npg=newload";
            string html = Get(form);
            Assert.StartsWith("OP", Value(html, "hid"));
            html = Post(form, html, "vendid", "", Inputs(html, "vendid", vend, "ddate1", "2026/11/01", "ddate2", "2026/11/30"));
            Assert.Equal("P" + run, Value(html, "grid2_ctl02_recchkid"));
            Assert.Equal(800m, decimal.Parse(Value(html, "total").Replace(",", "")));
            html = Post(form, html, "autobtn", "", Inputs(html, "autobtn", "autobtn"));
            Assert.Equal("M" + run, Value(html, "Grid1_ctl01_ordid1"));
            Assert.Equal("沖帳金額不符合!", Alert(Click(form, html, "Save", Inputs(html, "seltotal", "300"))));

            html = Click(form, html, "Save", Inputs(html));
            Assert.Equal("沖帳完成!", Alert(html));
            string hid = Value(html, "hid");
            foreach (string[] report in new[] { new[] { "INC010302a", "vendid" }, new[] { "INC010305a", "begvendid" } })
            {
                string page = "/INC/" + report[0] + ".aspx";
                Assert.Contains(">" + hid + "<", Click(page, Get(page), "Query", report[1], vend, "endvendid", vend));
            }
            // the vendors' balance sums what the vendor's offsets took
            const string sums = "/INC/inc010313.aspx";
            Assert.Matches(">" + vend + "<(.|\\n)*>廠商一<", Click(sums, Get(sums), "Query", "vendid", vend, "endvendid", vend, "endyymm", "9999/12"));
        }

        // A payment whose ticked line has a blank offset amount is refused and leaves no part of it stored.
        [Fact]
        public void PaymentWithABlankLineAmountIsRefusedAndStoresNothing()
        {
            string vend = PaymentVendor();
            const string form = "/INC/INC010202f.aspx?npg=newload";
            string html = Get(form);
            html = Post(form, html, "vendid", "", Inputs(html, "vendid", vend, "ddate1", "2026/11/01", "ddate2", "2026/11/30"));
            html = Post(form, html, "autobtn", "", Inputs(html, "autobtn", "autobtn"));
            Assert.NotEqual("沖帳完成!", Alert(Click(form, html, "Save", Inputs(html, "Grid1$ctl01$scredit", ""))));
            Assert.Equal(0L, Convert.ToInt64(ApprovalTests.Sql("select count(*) from incpayh where compid = '01' and vendid = '" + vend + "'")));
        }

        // The reports of the receipts list a saved offset of this run's customer (criteria left empty are open).
        [Theory]
        [InlineData("inc010301a", "custid", "endcustid")]
        [InlineData("INC010303a", "begcustid", "endcustid")]
        [InlineData("INC010306", "begcustid", "endcustid")]
        [InlineData("INC010310", "inbegcustid", "inendcustid")]
        [InlineData("INC010311", "begcustid", "endcustid")]
        public void ReceiptReportListsASavedOffset(string report, string from, string to)
        {
            string hid = SaveReceipt();
            string page = "/INC/" + report + ".aspx";
            string html = Click(page, Get(page), "Query", from, "C" + run, to, "C" + run);
            Assert.Contains(">" + hid + "<", html);
        }
    }
}
