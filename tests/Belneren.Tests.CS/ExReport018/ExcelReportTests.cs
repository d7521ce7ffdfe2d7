using System;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using System.Web;
using Belneren.Tests.EIPFREE;
using NPOI.HSSF.UserModel;
using Xunit;

namespace Belneren.Tests.ExReport018
{
    // Excel reports (018): the user form pop0302 opens from the POP menu in its container, on
    // /ExReport/ReportExcel.aspx with its criteria (apfieldquery). Its toolbar queries (the criteria go into
    // the page's queryParmeter) and exports: queryParmeter.Url leads to ExportForm.aspx with the criteria,
    // which sends the workbook filled from the template.
    public class ExcelReportTests : ModulePageTests
    {
        [Fact]
        public void ExcelReportLeadsToTheWorkbookFilledWithTheRowsOfTheCriteria()
        {
            string menu = Regex.Unescape(EipFreePortalTests.Send("POST", "/EIPFREE/Default.aspx/getMenus", "{\"pid\":\"POP\",\"tbName\":\"apmenu\",\"apMenuCode\":\"\"}", cookies, false).Body);
            Match link = Regex.Match(menu, "loadpg\\('\\.\\./common/([^']*)','pop0302'");
            Assert.True(link.Success, menu);
            string container = Get("/common/" + link.Groups[1].Value + "?pgid=pop0302");
            Match frame = Regex.Match(container, "<iframe [^>]*src=\"([^\"]*)\"");
            Assert.True(frame.Success, container);
            string path = new Uri(new Uri(EipFreePortalTests.Site + "/common/"), HttpUtility.HtmlDecode(frame.Groups[1].Value)).PathAndQuery;
            string page = Click(path, Get(path), "Query", "userid", "adm");
            Assert.Contains("btn_Click(&#39;Export&#39;)", page);

            // what the Export button's script opens: queryParmeter.Url(gid)
            string url = "/ExReport/ExportForm.aspx?gid=pop0302";
            foreach (Match m in Regex.Matches(page, "queryParmeter\\.Add\\(\"([^\"]*)\",\"([^\"]*)\"\\)"))
                url += "&" + Uri.EscapeDataString(m.Groups[1].Value) + "=" + Uri.EscapeDataString(m.Groups[2].Value);
            Assert.Equal("/ExReport/ExportForm.aspx?gid=pop0302&userid=adm", url);
            var req = (HttpWebRequest)WebRequest.Create(EipFreePortalTests.Site + url);
            req.CookieContainer = cookies;
            using (var resp = (HttpWebResponse)req.GetResponse())
            using (var body = new MemoryStream())
            {
                Assert.Equal("application/xls", resp.ContentType);
                resp.GetResponseStream().CopyTo(body);
                body.Position = 0;
                var book = new HSSFWorkbook(body);
                Assert.Equal("admin", book.GetSheetAt(0).GetRow(1).GetCell(1).StringCellValue);
            }
        }
    }
}
