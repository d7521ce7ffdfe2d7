/*
 * Drives the accounting pages over HTTP the way a browser does: it loads a page, then posts it
 * back through Click with name/value pairs for its fields. Grid lines travel as the JSON text that
 * Lines builds, and SaveVoucher reads the voucher number back from the page the save returns. The
 * later batch, move and report tests all start from a voucher saved this way. The report theory
 * shares one account and voucher, made by PostForReports the first time Reported is read, so that
 * every report is checked against the same posted data.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.ACT
{
    // The accounting pages of /ACT/ (001) on the running site, opened by their own URL behind the login
    // as the seeded admin (company 01, role ADMIN with the rights of the ACT programs). Each test posts
    // back through the page's toolbar as its buttons do (__doPostBack('btn', tag)).
    public class AccountingTests : ModulePageTests
    {
        // Lines of an edit grid as its client script leaves them in Grid1_Data.
        static string Lines(params Dictionary<string, string>[] rows)
        {
            // Each row becomes one added row, so Lines({coursebid:01, name:Bank}) gives
            // [{"RowState":"RowState.Add","Values":{"coursebid":"01","name":"Bank"}}], and no rows
            // give [].
            var s = new StringBuilder("[");
            foreach (var row in rows)
            {
                // The builder holds only "[" before the first row, so a length above 1 means a row
                // is already written and a comma must come first.
                if (s.Length > 1) s.Append(",");
                s.Append("{\"RowState\":\"RowState.Add\",\"Values\":{");
                bool first = true;
                foreach (var kv in row) { s.Append((first ? "" : ",") + "\"" + kv.Key + "\":\"" + kv.Value + "\""); first = false; }
                s.Append("}}");
            }
            return s.Append("]").ToString();
        }

        /// <summary>
        /// The date must be yyyy/MM/dd, because yymm is its first seven characters: "2026/11/02"
        /// gives "2026/11". porder takes the same value as bodyno.
        /// </summary>
        static Dictionary<string, string> VoucherLine(string bodyno, string courseid, string memo, string deval, string crval, string ddate = "2026/11/02")
        {
            return new Dictionary<string, string> {
                {"compid", ""}, {"hid", ""}, {"bodyno", bodyno}, {"porder", bodyno}, {"courseid", courseid}, {"coursebid", ""},
                {"deptid", "D1"}, {"ddate", ddate}, {"promemo", memo}, {"deval", deval}, {"crval", crval}, {"yymm", ddate.Substring(0, 7)}, {"custid", ""} };
        }

        // Saves a voucher of 2026/11/02 with two lines on account courseid and returns the number it was
        // saved under (taken when it is saved, by its date).
        string SaveVoucher(string courseid, string amount, string ddate = "2026/11/02")
        {
            // The first line debits amount and the second credits 30 on the same account, and the
            // header carries the same totals, so with amount "30" both sides come to 30.
            const string page = "/ACT/ACT0202f.aspx?npg=newload";
            string html = Get(page);
            // The hid of the new form is posted back as it is; the number that counts is the one
            // read after the save.
            string hid = Value(html, "hid");
            string lines = Lines(VoucherLine("1", courseid, "in " + run, amount, "0", ddate), VoucherLine("2", courseid, "out " + run, "0", "30", ddate));
            html = Click(page, html, "Save", "compid", "01", "isprotr", "0", "ddate", ddate, "hid", hid, "codeacc", "03",
                         "empid", "admin", "deval", amount, "crval", "30", "Grid1_Data", lines);
            // The number is read only after the page confirms the save, so a refused save fails
            // here rather than returning a blank or stale hid.
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            return Value(html, "hid");
        }

        [Fact]
        public void AccountGroupIsSavedListedAndADuplicateIsRefused()
        {
            const string form = "/ACT/ACT010101f.aspx?npg=newload";
            string group = "G" + run;
            // A new group is saved with cdit "0", whose side name is then looked for in the list
            // below.
            string html = Click(form, Get(form), "Save", "groupid", group, "name", "Assets " + run, "cdit", "0");
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            // Saving the same groupid a second time must be refused with RecordExists, even with
            // another name and side.
            html = Click(form, Get(form), "Save", "groupid", group, "name", "Again", "cdit", "1");
            Assert.Equal(EipFreePortalTests.Resource("RecordExists"), Alert(html));

            // the list links the group to its form, with the name of its side from the code list
            const string grid = "/ACT/ACT010101g.aspx";
            // From and to are both the new group, so the query lists only that group.
            html = Click(grid, Get(grid), "Query", "groupid", group, "endgroupid", group, "cdit", "");
            Assert.Contains("href=\"ACT010101f.aspx?groupid=" + group + "\"", html);
            Assert.Contains("借方", html);
            Assert.Equal("Assets " + run, Value(Get("/ACT/ACT010101f.aspx?groupid=" + group), "name"));
        }

        [Fact]
        public void AccountIsSavedWithItsSubAccounts()
        {
            const string form = "/ACT/ACT010106f.aspx?npg=newload";
            string course = "A" + run;
            // Two sub-account rows, 01 and 02, are saved with the account in one post.
            string lines = Lines(new Dictionary<string, string> { { "coursebid", "01" }, { "name", "Bank " + run } },
                                 new Dictionary<string, string> { { "coursebid", "02" }, { "name", "Till " + run } });
            string html = Click(form, Get(form), "Save", "compid", "01", "courseid", course, "name", "Cash", "groupid", "",
                                "shortname", "C", "engname", "Cash", "Grid1_Data", lines);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            html = Get("/ACT/ACT010106f.aspx?courseid=" + course + "&compid=01");
            Assert.Equal("Cash", Value(html, "name"));
            Assert.Contains("Bank " + run, html);
            Assert.Contains("Till " + run, html);

            const string grid = "/ACT/ACT010106g.aspx";
            html = Click(grid, Get(grid), "Query", "courseid", course, "endcourseid", course, "groupid", "");
            // In the page source the & of the link's query string is written as &amp;.
            Assert.Contains("href=\"ACT010106f.aspx?courseid=" + course + "&amp;compid=01\"", html);
        }

        [Fact]
        public void VoucherIsSavedWithItsLinesAndTheNextOneGetsTheNextNumber()
        {
            string hid = SaveVoucher("V" + run, "30");
            // Vouchers are numbered TR plus the year and month of their date plus four digits, so
            // 2026/11/02 gives, for example, TR26110007.
            Assert.Matches("^TR2611\\d{4}$", hid);

            string next = SaveVoucher("V" + run, "30");
            // Substring(6) keeps the four digits: after TR26110007 the next save must be
            // TR26110008.
            Assert.Equal(int.Parse(hid.Substring(6)) + 1, int.Parse(next.Substring(6)));

            string html = Get("/ACT/ACT0202f.aspx?compid=01&hid=" + hid);
            Assert.Contains("in " + run, html);
            Assert.Contains("out " + run, html);
        }

        [Fact]
        public void PostingToADateGivesTheBalancesByMonthAndDepartment()
        {
            string course = "P" + run;
            SaveVoucher(course, "30");
            const string batch = "/ACT/ACT010205.aspx";
            // Posting up to 2026/11/30 takes in the voucher of 2026/11/02 that was just saved.
            Click(batch, Get(batch), "Execute", "ddate", "2026/11/30");

            string html = Get("/ACT/act010220bg.aspx?npg=newload&courseid=" + course + "&compid=01");
            Assert.Contains("href=\"act010220bf.aspx?compid=01&amp;courseid=" + course + "&amp;yymm=2026/11&amp;deptid=D1\"", html);
            html = Get("/ACT/act010220bf.aspx?compid=01&courseid=" + course + "&yymm=2026/11&deptid=D1");
            // Both lines of the voucher are on this account, debit 30 and credit 30, so the
            // month's balance for department D1 shows 30.00 on each side.
            Assert.Equal("30.00", Value(html, "deval"));
            Assert.Equal("30.00", Value(html, "crval"));
        }

        [Fact]
        public void LinesMoveToAnotherAccountOnlyFromOneWithoutSubAccounts()
        {
            string from = "M" + run, to = "N" + run;
            string hid = SaveVoucher(from, "30");
            const string batch = "/ACT/ACT010210.aspx";
            // The range 2026/11/01 to 2026/11/30 holds the voucher's date, so its lines should now
            // be listed under account to.
            Click(batch, Get(batch), "Execute", "oldcourseid", from, "newcourseid", to, "ddate", "2026/11/01", "endddate", "2026/11/30");

            const string report = "/ACT/ACT010305.aspx";
            string html = Click(report, Get(report), "Query", "courseid", to, "endcourseid", to, "yymmdd", "2026/11/01", "endyymmdd", "2026/11/30");
            Assert.Contains("<td>" + hid + "</td>", html);
            Assert.Contains("in " + run, html);

            // an account with sub-accounts keeps its lines
            string parent = "S" + run;
            const string form = "/ACT/ACT010106f.aspx?npg=newload";
            // This account is saved with one sub-account line, which is what makes the move below
            // leave its lines where they are.
            Click(form, Get(form), "Save", "compid", "01", "courseid", parent, "name", "Parent", "groupid", "1",
                  "Grid1_Data", Lines(new Dictionary<string, string> { { "coursebid", "01" }, { "name", "Sub" } }));
            hid = SaveVoucher(parent, "30");
            // The same move as above is run, yet the report on parent must still list the new
            // voucher.
            Click(batch, Get(batch), "Execute", "oldcourseid", parent, "newcourseid", to, "ddate", "2026/11/01", "endddate", "2026/11/30");
            html = Click(report, Get(report), "Query", "courseid", parent, "endcourseid", parent, "yymmdd", "2026/11/01", "endyymmdd", "2026/11/30");
            Assert.Contains("<td>" + hid + "</td>", html);
        }
        [Fact]
        public void WithTransferVouchersSetNewVouchersAreListedAsTransferVouchers()
        {
            // the company's parameters: voucher system 01 (transfer vouchers); the form opens the saved
            // parameters, or a blank one when the company has none yet
            const string form = "/ACT/ACT010102f.aspx?compid=01";
            // Voucher system 01 is set, with transfer vouchers, so that new vouchers are made as
            // transfer vouchers.
            string html = Click(form, Get(form), "Save", "compid", "01", "codeact", "01", "codeaci", "01", "codeacz", "01", "closeddate", "");
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            const string page = "/ACT/ACT0202f.aspx?npg=newload";
            // After that setting the new voucher form carries isprotr 1 as a hidden field.
            Assert.Contains("name=\"isprotr\" id=\"isprotr\" type=\"hidden\" value=\"1\"", Get(page));
            // A one-line voucher of 2026/10/05 with an empty hid, so the number comes from the
            // save.
            html = Click(page, Get(page), "Save", "compid", "01", "isprotr", "1", "ddate", "2026/10/05", "hid", "", "codeacc", "03",
                         "empid", "admin", "deval", "5", "crval", "5", "Grid1_Data", Lines(VoucherLine("1", "T" + run, "t", "5", "0")));
            string hid = Value(html, "hid");

            const string transfers = "/ACT/ACT010214.aspx";
            // Both lists are queried on exactly the new number and on all of October, the month of
            // its date.
            html = Click(transfers, Get(transfers), "Query", "beghid", hid, "endhid", hid, "begddate", "2026/10/01", "endddate", "2026/10/31");
            Assert.Contains("iValue=\"" + hid + "\"", html);
            const string copies = "/ACT/ACT010209.aspx";
            html = Click(copies, Get(copies), "Query", "hid", hid, "endhid", hid, "ddate", "2026/10/01", "endddate", "2026/10/31");
            Assert.Contains("iValue=\"" + hid + "\"", html);
            // a range with no voucher says so
            html = Click(copies, Get(copies), "Query", "hid", "", "endhid", "", "ddate", "1990/01/01", "endddate", "1990/01/31");
            Assert.Equal(EipFreePortalTests.Resource("No_Data_Found"), Alert(html));
        }
        [Fact]
        public void TemplateAccountsOfAGroupAreListedAndAnEmptyGroupSaysSo()
        {
            // seed: the template chart of group 1 (assets) holds 1101, 1102, 1141
            const string page = "/ACT/ACT010105.aspx";
            // Group 1 must list one of its seeded template accounts and must leave out an account
            // of another group.
            string html = Click(page, Get(page), "Query", "groupid", "1");
            Assert.Contains("銀行存款", html);
            Assert.DoesNotContain("營業收入", html);
            // A group id that no template account has must give the No_Data_Found alert.
            html = Click(page, Get(page), "Query", "groupid", "none" + run);
            Assert.Equal(EipFreePortalTests.Resource("No_Data_Found"), Alert(html));
        }

        [Fact]
        public void AccountingSetupIsCopiedToAnotherCompany()
        {
            const string form = "/ACT/ACT010106f.aspx?npg=newload";
            string course = "C" + run;
            string html = Click(form, Get(form), "Save", "compid", "01", "courseid", course, "name", "Copied " + run, "groupid", "1",
                                "Grid1_Data", Lines(new Dictionary<string, string> { { "coursebid", "01" }, { "name", "Sub " + run } }));
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            const string batch = "/ACT/ACT010108.aspx";
            // Company 01's setup is copied to 02, after which the account and its sub-account must
            // open under compid 02.
            Click(batch, Get(batch), "Execute", "compid", "01", "tocompid", "02");
            html = Get("/ACT/ACT010106f.aspx?courseid=" + course + "&compid=02");
            Assert.Equal("Copied " + run, Value(html, "name"));
            Assert.Contains("Sub " + run, html);
        }
        // For the reports: an account of group 1 in the chart, a voucher on it on a day of its own in the
        // 1990s (so that few other rows share its month) and the vouchers posted to that day.
        static readonly Lazy<string[]> Reported = new Lazy<string[]>(() => new AccountingTests().PostForReports());

        /// <summary>
        /// PostForReports runs on a fresh instance only when Reported.Value is first read, so every
        /// case of the theory shares one account, voucher and date. The year is 1990 to 1999, the
        /// month 1 to 12 and the day 1 to 28, so the date exists in every month; for example
        /// 1995/07/14 gives the month 1995/07.
        /// </summary>
        string[] PostForReports()
        {
            var rnd = new Random();
            string ddate = string.Format("{0}/{1:00}/{2:00}", rnd.Next(1990, 2000), rnd.Next(1, 13), rnd.Next(1, 29));
            string course = "R" + run;
            const string form = "/ACT/ACT010106f.aspx?npg=newload";
            // The account is saved with no sub-account lines.
            Click(form, Get(form), "Save", "compid", "01", "courseid", course, "name", "Report " + run, "groupid", "1", "Grid1_Data", "");
            string hid = SaveVoucher(course, "30", ddate);
            const string batch = "/ACT/ACT010205.aspx";
            // Posting up to the voucher's own date takes the voucher into the balances that the
            // monthly reports read.
            Click(batch, Get(batch), "Execute", "ddate", ddate);
            // The order of this array gives the {0} to {3} placeholders of the filters.
            return new[] { course, hid, ddate, ddate.Substring(0, 7) };
        }

        // Each report page run with its filters ({0} the account, {1} the voucher, {2} its date, {3} its
        // month) shows the account (A) or the voucher (V).
        [Theory]
        [InlineData("ACT010301", "A", "groupid=1&endgroupid=1&courseid={0}&endcourseid={0}")]
        [InlineData("ACT010302", "V", "begddate={2}&endddate={2}&beghid={1}&endhid={1}")]
        [InlineData("ACT010303", "V", "yymmdd={2}&endyymmdd={2}")]
        [InlineData("ACT010304", "V", "hid={1}&endhid={1}&ddate={2}&endddate={2}&empid=")]
        [InlineData("ACT010305", "V", "courseid={0}&endcourseid={0}&yymmdd={2}&endyymmdd={2}")]
        [InlineData("ACT010306", "V", "courseid={0}&yymmdd={2}&endyymmdd={2}")]
        [InlineData("ACT010307", "A", "yymm={3}")]
        [InlineData("ACT010308", "A", "deptid=D1&yymm={3}&endyymm={3}")]
        [InlineData("ACT010309", "A", "yymm={3}&endyymm={3}")]
        [InlineData("ACT010311", "A", "endyymm={3}")]
        [InlineData("ACT010313", "A", "yymm={3}&deptid=D1")]
        [InlineData("ACT010314", "V", "bhid={1}&ehid={1}")]
        public void ReportShowsThePostedVoucher(string report, string shows, string filter)
        {
            string[] d = Reported.Value;
            var fields = new List<string>();
            // A filter such as "yymm={3}&endyymm={3}" with month 1995/07 yields yymm, 1995/07,
            // endyymm, 1995/07; a pair like "empid=" gives an empty value.
            foreach (string pair in string.Format(filter, d).Split('&'))
            {
                fields.Add(pair.Split('=')[0]);
                fields.Add(pair.Split('=')[1]);
            }
            string page = "/ACT/" + report + ".aspx";
            // The fields go to the Query post as one flat list of name, value, name, value.
            string html = Click(page, Get(page), "Query", fields.ToArray());
            // a cell of the report, not the filter's own input
            Assert.Contains("<td>" + (shows == "A" ? d[0] : d[1]) + "</td>", html);
        }
    }
}
