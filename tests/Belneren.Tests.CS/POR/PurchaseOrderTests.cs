using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Belneren.Tests.WorkFlow;
using Xunit;

namespace Belneren.Tests.POR
{
    // The purchase order pages of /POR/ and /PurchaseOrder/ (030) on the running site, opened by their
    // own URL behind the login as the seeded admin (company 01). Each test posts back through the
    // page's toolbar as its buttons do (__doPostBack('btn', tag)).
    public class PurchaseOrderTests : ModulePageTests
    {
        // POR0205: a repair saved under a fresh PA number of its date is listed by the grid of its
        // customer and opens again from the grid's link; a customer with no repairs finds nothing.
        [Fact]
        public void RepairIsNumberedSavedListedAndOpened()
        {
            string form = "/POR/por0205f.aspx?npg=newload";
            string html = Click(form, Get(form), "Save", "compid", "01", "ddate", "2026/12/14", "empid", "admin",
                "custid", "C" + run, "productid", "P" + run, "num", "2", "amt", "300", "reason", "broken " + run);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            string hid = Value(html, "hid");
            Assert.Matches("^PA2612\\d{4}$", hid);

            string grid = "/POR/por0205g.aspx";
            html = Click(grid, Get(grid), "Query", "hid", "", "endhid", "", "custid", "C" + run);
            Assert.Contains("por0205f.aspx?compid=01&amp;hid=" + hid + "\"", html);
            Assert.Equal(EipFreePortalTests.Resource("No_Data_Found"),
                Alert(Click(grid, Get(grid), "Query", "hid", "", "endhid", "", "custid", "X" + run)));

            html = Get("/POR/por0205f.aspx?compid=01&hid=" + hid);
            Assert.Equal("broken " + run, Value(html, "reason"));
        }

        // POR0205 set to number by the hid itself (apsetidh codegd '1'): a new repair opens with PA.
        [Fact]
        public void RepairNumberedByItsHidOpensWithTheHid()
        {
            ApprovalTests.Sql("insert into apsetidh (prg_name, codegd, hidsno) values ('por0205', '1', 4)");
            try
            {
                Assert.Equal("PA", Value(Get("/POR/por0205f.aspx?npg=newload"), "hid"));
            }
            finally
            {
                ApprovalTests.Sql("delete from apsetidh where prg_name = 'por0205'");
            }
        }

        // POR0101: a product saved with two unit prices comes back with its price lines, and the grid
        // finds it by its number range.
        [Fact]
        public void ProductIsSavedWithItsUnitPrices()
        {
            string product = "T" + run;
            string form = "/PurchaseOrder/por0101f.aspx?npg=newload";
            string lines = "[{\"RowState\":\"RowState.Add\",\"Values\":{\"bodyno\":\"1\",\"codeuni\":\"PCS\",\"ddate\":\"2026/12/01\",\"uniprice\":\"12.5\"}}," +
                           "{\"RowState\":\"RowState.Add\",\"Values\":{\"bodyno\":\"2\",\"codeuni\":\"SET\",\"ddate\":\"2026/12/02\",\"uniprice\":\"99\"}}]";
            string html = Click(form, Get(form), "Save", "compid", "01", "productid", product, "productname", "Widget " + run,
                "spec", "S", "stprice", "10", "Grid1_Data", lines);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            html = Get("/PurchaseOrder/por0101f.aspx?productid=" + product + "&compid=01");
            Assert.Equal("Widget " + run, Value(html, "productname"));
            Assert.Contains("iValue=\"12.5000\"", html);
            Assert.Contains("iValue=\"99.0000\"", html);

            string grid = "/PurchaseOrder/por0101g.aspx";
            html = Click(grid, Get(grid), "Query", "productid", product, "endproductid", product, "codequo", "");
            Assert.Contains("por0101f.aspx?productid=" + product + "&amp;compid=01", html);
        }
            // Saves an order of the seeded customer C001 with one line of product "P" + run and returns the
        // number it was saved under (taken from the PR series when it is saved).
        string SaveOrder(string ddate = "2026/12/10")
        {
            string form = "/PurchaseOrder/por0201f.aspx?npg=newload";
            var line = new StringBuilder("[{\"RowState\":\"RowState.Add\",\"Values\":{");
            foreach (string c in "compid ddate hid spec machid codecol bkqty pdate coderem shid sbodyno".Split(' '))
                line.Append("\"" + c + "\":\"\",");
            line.Append("\"bodyno\":\"1\",\"productid\":\"P" + run + "\",\"codeuni\":\"PCS\",\"num\":\"3\",\"uniprice\":\"12.5\",\"amt\":\"37.5\",\"flag\":\"0\",\"iszg\":\"0\",\"isjf\":\"1\"}}]");
            string html = Click(form, Get(form), "Save", "compid", "01", "ddate", ddate, "hid", "", "custid", "C001", "caseno", "K" + run,
                "userid", "admin", "ispreorder", "0", "codetx", "01", "amt", "37.5", "memo", "order " + run, "Grid1_Data", line.ToString());
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            return Value(html, "hid");
        }

        // Saves a shipment of the seeded customer for order, imports the order's lines into it and
        // returns its number.
        string ShipOrder(string order)
        {
            string form = "/POR/por0203f.aspx?npg=newload";
            string html = Click(form, Get(form), "Save", "compid", "01", "ddate", "2026/12/11", "hid", "", "custid", "C001", "ordid", order,
                "userid", "admin", "codetx", "01", "taxrate", "5", "amt", "0", "memo", "ship " + run, "Grid1_Data", "[]");
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            string ship = Value(html, "hid");
            Assert.Equal("請選擇訂單單號", Alert(Press(form, html, "import", "compid", "01", "hid", ship, "ordid", "").Body));
            EipFreePortalTests.Reply r = Press(form, html, "import", "compid", "01", "hid", ship, "ordid", order);
            Assert.Equal(302, r.Status);
            Assert.EndsWith("/POR/por0203f.aspx?compid=01&hid=" + ship, r.Location);
            return ship;
        }

        // Posts the page back through one of its own buttons (not the toolbar).
        EipFreePortalTests.Reply Press(string path, string html, string button, params string[] fields)
        {
            var form = new StringBuilder(button + "=" + button);
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"(__\\w+)\" id=\"__\\w+\" value=\"([^\"]*)\""))
                form.Append("&" + m.Groups[1].Value + "=" + HttpUtility.UrlEncode(HttpUtility.HtmlDecode(m.Groups[2].Value)));
            for (int i = 0; i < fields.Length; i += 2)
                form.Append("&" + fields[i] + "=" + HttpUtility.UrlEncode(fields[i + 1]));
            return EipFreePortalTests.Send("POST", path, form.ToString(), cookies, false, "application/x-www-form-urlencoded");
        }

        // POR0203: the import of a shipment asks for its header to be saved first and for an order;
        // then it copies the order's lines to the shipment (sp_por0203), which lists them.
        [Fact]
        public void ShipmentImportsTheLinesOfAnOrder()
        {
            string order = SaveOrder();
            string form = "/POR/por0203f.aspx?npg=newload";
            Assert.Equal("請先保存頭檔", Alert(Press(form, Get(form), "import", "compid", "01", "hid", "PE" + run, "ordid", order).Body));
            string ship = ShipOrder(order);

            string html = Get("/POR/por0203f.aspx?compid=01&hid=" + ship);
            Assert.Contains("iValue=\"P" + run + "\"", html);
            Assert.Contains("iValue=\"" + order + "\"", html);
        }

        // POR0204: a return imports the lines of a shipment of its customer (sp_por0204), taking back
        // what was shipped; a second return of the same shipment finds it all taken back already.
        [Fact]
        public void ReturnImportsWhatIsLeftOfAShipment()
        {
            string ship = ShipOrder(SaveOrder());
            string[] qty = new string[2];
            for (int i = 0; i < 2; i++)
            {
                string form = "/PurchaseOrder/por0204f.aspx?npg=newload";
                string html = Click(form, Get(form), "Save", "compid", "01", "ddate", "2026/12/12", "hid", "", "custid", "C001", "amt", "0",
                    "memo", "", "Grid1_Data", "[]");
                Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
                string hid = Value(html, "hid");
                if (i == 0) Assert.Equal("請選擇出貨單號", Alert(Press(form, html, "inport", "compid", "01", "hid", hid, "exhid", "").Body));
                Assert.Equal(302, Press(form, html, "inport", "compid", "01", "hid", hid, "exhid", ship).Status);
                // the line: … outnum, qty, oqty
                Match m = Regex.Match(Get("/PurchaseOrder/por0204f.aspx?compid=01&hid=" + hid), "iValue=\"P" + run + "\".*?iValue=\"(PCS)\".*?iValue=\"([\\d.]+)\".*?iValue=\"([\\d.]+)\".*?iValue=\"([\\d.]+)\"", RegexOptions.Singleline);
                Assert.True(m.Success, hid);
                Assert.Equal("3.0000", m.Groups[2].Value);
                qty[i] = m.Groups[3].Value + "/" + m.Groups[4].Value;
            }
            Assert.Equal(new[] { "3.0000/0.0000", "0.0000/3.0000" }, qty);
        }

        // POR0301 / POR0302: the order lines and the shipment lines reports list the lines of an order
        // and of the shipment that imported it, by the order's number; another customer finds nothing.
        [Fact]
        public void ReportsListTheLinesOfAnOrderAndItsShipment()
        {
            string order = SaveOrder();
            ShipOrder(order);
            foreach (string report in new[] { "/PurchaseOrder/por0301.aspx", "/PurchaseOrder/por0302.aspx" })
            {
                string html = Click(report, Get(report), "Query", "ddate", "2026/12/01", "endddate", "2026/12/31", "custid", "C001", "endcustid", "C001",
                    "productid", "", "endproductid", "", "ordid", order, "endordid", order);
                Assert.Contains(">P" + run + "<", html);
                Assert.Contains("1 / 1", html);
                Assert.Equal(EipFreePortalTests.Resource("No_Data_Found"), Alert(Click(report, Get(report), "Query", "ddate", "2026/12/01",
                    "endddate", "2026/12/31", "custid", "X" + run, "endcustid", "X" + run, "ordid", order, "endordid", order)));
            }
        }

        // POR0201: orders saved one after the other take the next numbers of the PR series of their
        // date, keep their line, and are listed by the grid of their date and customer. (A date of this
        // run's own, so that the grid's first page holds this run's orders.)
        [Fact]
        public void OrdersAreNumberedSavedWithTheirLineAndListed()
        {
            string ddate = (2100 + Convert.ToInt32(run, 16) % 800) + "/12/10";
            string first = SaveOrder(ddate), second = SaveOrder(ddate);
            Assert.Matches("^PR" + ddate.Substring(2, 2) + "12\\d{4}$", first);
            Assert.Equal(int.Parse(first.Substring(6)) + 1, int.Parse(second.Substring(6)));

            string html = Get("/PurchaseOrder/por0201f.aspx?compid=01&hid=" + second);
            Assert.Equal("order " + run, Value(html, "memo"));
            Assert.Contains("iValue=\"P" + run + "\"", html);

            string grid = "/PurchaseOrder/por0201g.aspx";
            html = Click(grid, Get(grid), "Query", "ddate", ddate, "endddate", ddate, "custid", "C001", "userid", "");
            Assert.Contains("por0201f.aspx?compid=01&amp;hid=" + first + "\"", html);
            Assert.Contains("por0201f.aspx?compid=01&amp;hid=" + second + "\"", html);
        }

        // POR0201: a new order's line takes its unit price from the machine price with no machine and
        // colour (mrpmacb, a numeric column).
        [Fact]
        public void NewOrderLineTakesTheMachinePrice()
        {
            ApprovalTests.Sql("insert into mrpmacb (compid, machid, codecol, uniprice) values ('" + run + "', '', '', 12.5)");
            try
            {
                Assert.Equal("12.50", Value(Get("/PurchaseOrder/por0201f.aspx?npg=newload"), "uniprice_GridViewEdit"));
            }
            finally
            {
                ApprovalTests.Sql("delete from mrpmacb where compid = '" + run + "'");
            }
        }

        // POR0201: choosing a customer fills in its salesman; clearing the customer again clears him.
        [Fact]
        public void ClearingTheCustomerClearsTheSalesman()
        {
            string form = "/PurchaseOrder/por0201f.aspx?npg=newload";
            string html = Post(form, Get(form), "", "", "custid", "C001");
            Assert.Contains("id=\"userid\" value=\"admin\"", html);
            Assert.Contains("id=\"userid\" value=\"\"", Post(form, html, "", "", "custid", ""));
        }
    }
}
