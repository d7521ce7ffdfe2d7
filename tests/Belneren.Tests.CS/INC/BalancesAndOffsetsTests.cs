using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Belneren.Tests.WorkFlow;
using Xunit;

namespace Belneren.Tests.INC
{
    // ACT and INC: the programs opened from the EIPFREE menu through their container, on
    // the running site behind the login as the seeded admin (company 01), each with keys of its own run.
    public class BalancesAndOffsetsTests : ModulePageTests
    {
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
            Match body = Regex.Match(form, "getElementById\\('bodygrid'\\);if\\(f\\)\\{f\\.src='(/ACT/act010220bg\\.aspx\\?[^']*)'");
            Assert.True(body.Success, form);

            string html = Get(body.Groups[1].Value);
            Assert.Contains("href=\"act010220bf.aspx?compid=01&amp;courseid=" + course + "&amp;yymm=2026/10&amp;deptid=D1\"", html);
            Assert.Contains("href=\"act010220bf.aspx?compid=01&amp;courseid=" + course + "&amp;yymm=2026/11&amp;deptid=D2\"", html);
        }

        // The numbers of a grid column of the offset form, e.g. "K1;K2;".
        static string Column(string html, string grid, string column)
        {
            string s = "";
            foreach (Match m in Regex.Matches(html, "<input [^>]*value=\"([^\"]*)\"[^>]*id=\"" + grid + "_ctl\\d+_" + column + "\""))
                s += m.Groups[1].Value + ";";
            return s;
        }

        // Opens a new offset of the party in the form, checks the cheques (payment items) and the source
        // lines it is offered, saves it when it is offered any, and returns its number.
        string Offset(string form, string field, string party, string cheques, string lines)
        {
            string html = Get(form);
            html = Post(form, html, field, "", IncomeTests.Inputs(html, field, party, "ddate1", "2026/11/01", "ddate2", "2026/11/30"));
            html = Post(form, html, "autobtn", "", IncomeTests.Inputs(html, "autobtn", "autobtn"));
            Assert.Equal(cheques, Column(html, "grid2", "recchkid"));
            Assert.Equal(lines, Column(html, "Grid1", "ordid1"));
            if (cheques == "") return "";
            html = Click(form, html, "Save", IncomeTests.Inputs(html));
            Assert.Equal("沖帳完成!", Alert(html));
            return Value(html, "hid");
        }

        void Delete(string saved)
        {
            string html = Get(saved);
            Click(saved, html, "Delete", IncomeTests.Inputs(html));
        }

        // A saved receipt uses up its cheque and the source lines it offsets: the next receipt of the
        // customer is offered neither, and deleting the receipt gives both back.
        [Fact]
        public void ReceiptsUseUpTheirChequesAndSourceLinesAndADeletedOneGivesThemBack()
        {
            string cust = "C" + run;
            ApprovalTests.Sql("insert into cust (compid, custid, shortname, empid) values ('01', '" + cust + "', 'Offsets " + run + "', 'admin')");
            ApprovalTests.Sql("insert into astrecchk (compid, recchkid, custid, chkval, scredit) values ('01', 'K1" + run + "', '" + cust + "', 1000, 0)");
            ApprovalTests.Sql("insert into porexporth (compid, hid, ddate, custid, amt, credit, scredit, ncredit, closed) values " +
                              "('01', 'E1" + run + "', '2026/11/05', '" + cust + "', 1000, 1000, 0, 1000, '0'), ('01', 'E2" + run + "', '2026/11/06', '" + cust + "', 600, 600, 0, 600, '0')");
            string form = Frames("INC", "02", "INC010201")["headform"];

            string first = Offset(form, "custid", cust, "K1" + run + ";", "E1" + run + ";E2" + run + ";");
            ApprovalTests.Sql("insert into astrecchk (compid, recchkid, custid, chkval, scredit) values ('01', 'K2" + run + "', '" + cust + "', 600, 0)");
            Offset(form, "custid", cust, "K2" + run + ";", "E2" + run + ";");
            Offset(form, "custid", cust, "", "");

            Delete("/INC/INC010201f.aspx?hid=" + first + "&compid=01");
            Offset(form, "custid", cust, "K1" + run + ";", "E1" + run + ";");
        }

        // A saved payment uses up its cheque and the asset purchases it offsets (source AM, its offset
        // column scredit): the next payment to the vendor is offered neither, and deleting it gives both back.
        [Fact]
        public void PaymentsUseUpTheirChequesAndAssetLinesAndADeletedOneGivesThemBack()
        {
            string vend = "V" + run;
            ApprovalTests.Sql("insert into vend (compid, vendid, shortname) values ('01', '" + vend + "', 'Offsets " + run + "')");
            ApprovalTests.Sql("insert into astpaychk (compid, paychkid, vendid, chkval, scredit) values ('01', 'P1" + run + "', '" + vend + "', 800, 0)");
            ApprovalTests.Sql("insert into assmeans (compid, meansid, meansname, qty, purchasedate, vendid, purchaseamt) values " +
                              "('01', 'M1" + run + "', 'Copier', 1, '2026/11/10', '" + vend + "', 800), ('01', 'M2" + run + "', 'Desk', 1, '2026/11/11', '" + vend + "', 300)");
            string form = Frames("INC", "02", "INC010202")["headform"];

            string first = Offset(form, "vendid", vend, "P1" + run + ";", "M1" + run + ";M2" + run + ";");
            ApprovalTests.Sql("insert into astpaychk (compid, paychkid, vendid, chkval, scredit) values ('01', 'P2" + run + "', '" + vend + "', 300, 0)");
            Offset(form, "vendid", vend, "P2" + run + ";", "M2" + run + ";");
            Offset(form, "vendid", vend, "", "");

            Delete("/INC/INC010202f.aspx?hid=" + first + "&compid=01");
            Offset(form, "vendid", vend, "P1" + run + ";", "M1" + run + ";");
        }
    }
}
