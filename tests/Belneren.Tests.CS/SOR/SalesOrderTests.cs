using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.SOR
{
    // The SOR pages of /SOR/ (031) on the running site, behind the login as the seeded admin
    // (company 01); each test posts back through the page's toolbar (__doPostBack('btn', tag)).
    public class SalesOrderTests : ModulePageTests
    {
        // SYJ0205: a sales material saved with two colours and a specification opens again with them,
        // and the grid lists it by its number and by a part of its name.
        [Fact]
        public void SalesMaterialIsSavedWithItsColoursAndSpecs()
        {
            string mat = "M" + run;
            string form = "/SOR/SYJ0205f.aspx?npg=newload";
            string cols = "[{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"codecol\":\"BK\"}}," +
                          "{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"codecol\":\"WH\"}}]";
            string specs = "[{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"spec\":\"L\"}}]";
            string html = Click(form, Get(form), "Save", "compid", "01", "codebsi", "s", "matid", mat, "matname", "Cloth " + run,
                "codequo", "01", "safeqty", "5", "memo", "", "colGridView_Data", cols, "specGridView_Data", specs);
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));

            html = Get("/SOR/SYJ0205f.aspx?compid=01&matid=" + mat);
            Assert.Contains("value=\"Cloth " + run + "\"", html);
            Assert.Contains("iValue=\"WH\"", html);
            Assert.Contains("iValue=\"L\"", html);

            string grid = "/SOR/SYJ0205g.aspx";
            html = Click(grid, Get(grid), "Query", "matid", "", "endmatid", "", "matname", run);
            Assert.Contains("SYJ0205f.aspx?compid=01&amp;matid=" + mat + "\"", html);
        }
        // SYJ0205: the colours (and specs) ticked and deleted in the grid are gone after the page's delete button,
        // the others stay; a material number with an apostrophe.
        [Fact]
        public void SalesMaterialColoursAndSpecsAreDeletedByTheirDeleteButtons()
        {
            string mat = "O'" + run;
            string form = "/SOR/SYJ0205f.aspx?npg=newload";
            string cols = "[{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"codecol\":\"BK\"}}," +
                          "{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"codecol\":\"WH\"}}]";
            string specs = "[{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"spec\":\"L\"}}," +
                           "{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"spec\":\"XL\"}}]";
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(form, Get(form), "Save", "compid", "01", "codebsi", "s",
                "matid", mat, "matname", "Cloth " + run, "codequo", "01", "safeqty", "5", "memo", "", "colGridView_Data", cols, "specGridView_Data", specs)));

            form = "/SOR/SYJ0205f.aspx?compid=01&matid=" + HttpUtility.UrlEncode(mat);
            string html = Post(form, Get(form), "", "", "matid", mat, "btnDelCol", "",
                "colGridView_Data", "[{\"RowState\":\"RowState.Delete\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"codecol\":\"BK\"}}]");
            Assert.DoesNotContain("iValue=\"BK\"", html);
            Assert.Contains("iValue=\"WH\"", html);
            html = Post(form, html, "", "", "matid", mat, "btnDelSpec", "",
                "specGridView_Data", "[{\"RowState\":\"RowState.Delete\",\"Values\":{\"compid\":\"01\",\"matid\":\"" + mat + "\",\"spec\":\"L\"}}]");
            Assert.DoesNotContain("iValue=\"L\"", html);
            Assert.Contains("iValue=\"XL\"", html);
            html = Get(form);
            Assert.DoesNotContain("iValue=\"BK\"", html);
            Assert.Contains("iValue=\"WH\"", html);
            Assert.DoesNotContain("iValue=\"L\"", html);
            Assert.Contains("iValue=\"XL\"", html);
        }
            // SYJ0102: a product saved with a sales material in its bill of materials opens again with the
        // material's line, and the grid finds it by a part of its name.
        [Fact]
        public void ProductIsSavedWithItsBillOfMaterials()
        {
            string mat = "A" + run, product = "S" + run;
            string form = "/SOR/SYJ0205f.aspx?npg=newload";
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(form, Get(form), "Save", "compid", "01", "codebsi", "s",
                "matid", mat, "matname", "Screw " + run, "codequo", "01", "safeqty", "0", "memo", "", "colGridView_Data", "[]", "specGridView_Data", "[]")));
            form = "/SOR/SYJ0102f.aspx?npg=newload";
            string lines = "[{\"RowState\":\"RowState.Add\",\"Values\":{\"compid\":\"01\",\"productid\":\"" + product + "\",\"matid\":\"" + mat + "\",\"qty\":\"4\",\"codeas\":\"01\"}}]";
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(form, Get(form), "Save", "compid", "01", "productid", product,
                "productname", "Chair " + run, "band", "B", "codequo", "01", "descriptionpublic", "", "catset", "", "imgsrc", "", "asGridView_Data", lines)));

            string html = Get("/SOR/SYJ0102f.aspx?productid=" + product + "&compid=01");
            Assert.Contains("value=\"Chair " + run + "\"", html);
            Assert.Contains("iValue=\"" + mat + "\"", html);
            Assert.Contains("Screw " + run, html);

            string grid = "/SOR/SYJ0102g.aspx";
            html = Click(grid, Get(grid), "Query", "productid", "", "endproductid", "", "productname", "Chair " + run);
            Assert.Contains("SYJ0102f.aspx?productid=" + product + "&amp;compid=01\"", html);
        }
        // SYJ0102 (and SOR0203): a line of a bill of materials ticked and deleted in the grid is gone after the
        // page's delete button, the other line stays; a product number with an apostrophe.
        [Fact]
        public void BillOfMaterialsLinesAreDeletedByTheDeleteButton()
        {
            string product = "S'" + run;
            string[] mats = { "A" + run, "B" + run };
            var lines = new StringBuilder();
            foreach (string mat in mats)
            {
                string f = "/SOR/SYJ0205f.aspx?npg=newload";
                Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(f, Get(f), "Save", "compid", "01", "codebsi", "s",
                    "matid", mat, "matname", "Part " + mat, "codequo", "01", "safeqty", "0", "memo", "", "colGridView_Data", "[]", "specGridView_Data", "[]")));
                lines.Append((lines.Length == 0 ? "[" : ",") + Line("RowState.Add", product, mat));
            }
            string form = "/SOR/SYJ0102f.aspx?npg=newload";
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(form, Get(form), "Save", "compid", "01", "productid", product,
                "productname", "Table " + run, "band", "B", "codequo", "01", "descriptionpublic", "", "catset", "", "imgsrc", "", "asGridView_Data", lines + "]")));

            form = "/SOR/SYJ0102f.aspx?productid=" + HttpUtility.UrlEncode(product) + "&compid=01";
            string html = Post(form, Get(form), "", "", "productid", product, "btnDelAs", "", "asGridView_Data", "[" + Line("RowState.Delete", product, mats[0]) + "]");
            Assert.DoesNotContain("Part " + mats[0], html);
            Assert.Contains("Part " + mats[1], html);
            html = Get(form);
            Assert.DoesNotContain("Part " + mats[0], html);
            Assert.Contains("Part " + mats[1], html);

            string sor = "/SOR/SOR0203f.aspx?npg=newload";
            Post(sor, Get(sor), "", "", "btnDelAs", "", "asGridView_Data", "[" + Line("RowState.Delete", product, mats[1]) + "]");
            Assert.DoesNotContain("Part " + mats[1], Get(form));
        }

        private static string Line(string state, string product, string mat)
        {
            return "{\"RowState\":\"" + state + "\",\"Values\":{\"compid\":\"01\",\"productid\":\"" + product + "\",\"matid\":\"" + mat + "\",\"qty\":\"1\",\"codeas\":\"01\"}}";
        }

        // SOR0203: a shipment saved with a line takes the number of the PE series of its date that follows
        // the shipment POR0203 saved in the same month (both number porexporth in one series), opens again
        // with its line and is listed by the grid of its date and customer. (A month of this run's own.)
        [Fact]
        public void ShipmentIsSavedWithItsLines()
        {
            string ddate = (2100 + Convert.ToInt32(run, 16) % 800) + "/11/13";
            string por = "/POR/por0203f.aspx?npg=newload";
            string html = Click(por, Get(por), "Save", "compid", "01", "ddate", ddate, "hid", "", "custid", "C001", "ordid", "",
                "userid", "admin", "codetx", "01", "taxrate", "5", "amt", "0", "memo", "por " + run, "Grid1_Data", "[]");
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            Assert.EndsWith("0001", Value(html, "hid"));
            string form = "/SOR/SOR0203f.aspx?npg=newload";
            var line = new StringBuilder("[{\"RowState\":\"RowState.Add\",\"Values\":{");
            foreach (string c in "compid custid ddate hid ordid ordbodyno ordproductid spec codecol memo".Split(' '))
                line.Append("\"" + c + "\":\"\",");
            line.Append("\"bodyno\":\"1\",\"productid\":\"P" + run + "\",\"ordnum\":\"0\",\"qty\":\"2\",\"uniprice\":\"10\",\"amt\":\"20\"}}]");
            html = Click(form, Get(form), "Save", "compid", "01", "custid", "C001", "ddate", ddate, "hid", "", "ordid", "",
                "contack", "Lee", "codetx", "1", "taxrate", "5", "amt", "20", "memo", "sor " + run, "Grid1_Data", line.ToString());
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(html));
            string hid = Regex.Match(html, "<input [^>]*value=\"(PE" + ddate.Substring(2, 2) + "11\\d{4})\"[^>]*id=\"hid\"").Groups[1].Value;
            Assert.Equal("PE" + ddate.Substring(2, 2) + "110002", hid);

            html = Get("/SOR/SOR0203f.aspx?compid=01&hid=" + hid);
            Assert.Contains("value=\"sor " + run + "\"", html);
            Assert.Contains("iValue=\"P" + run + "\"", html);

            string grid = "/SOR/SOR0203g.aspx";
            html = Click(grid, Get(grid), "Query", "ddate", ddate, "endddate", ddate, "custid", "C001", "userid", "");
            Assert.Contains("SOR0203f.aspx?compid=01&amp;hid=" + hid + "\"", html);
        }
    }
}
