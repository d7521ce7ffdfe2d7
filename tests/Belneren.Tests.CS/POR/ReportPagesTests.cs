using System.Text.RegularExpressions;
using Belneren.Tests.EIPFREE;
using Belneren.Tests.WorkFlow;
using Xunit;

namespace Belneren.Tests.POR
{
    // The POR report pages of 030 whose code names a report (DataSchema) and its criteria but no query:
    // ProductReportPage (por0303a), BatchReportPage (por0305), BatchListReportPage (por0306), opened as
    // the menu opens them (the POR Reports menu, the container and its report frame).
    public class ReportPagesTests : ModulePageTests
    {
        // The report opens from the menu, and its query says that the report has no query set.
        [Theory]
        [InlineData("por0303a")]
        [InlineData("por0305")]
        [InlineData("por0306")]
        public void ReportOpensFromTheMenuAndSaysItHasNoQuery(string pgid)
        {
            string report = Open(pgid, out string html);
            Assert.Contains("id=\"iReport1\"", html);
            Assert.Equal(EipFreePortalTests.Resource("NotSettingSql"), Alert(Click(report, html, "Query")));
        }

        // The query a designer gives the report (ReportHead, the page the designer's tree opens for a
        // report group) is filled from the page's own criteria: the rows of this run for their range,
        // "查無資料!" for a range with none. The report's query is put back empty afterwards.
        [Theory]
        [InlineData("por0303a", "productid between '@productid#r@' and '@endproductid#e@'", "productid", "endproductid")]
        [InlineData("por0305", "productid like '@hid#r@%'", "hid", null)]
        [InlineData("por0306", "productid like '@hid#r@%'", "hid", null)]
        public void ReportAnswersTheQuerySetInTheDesigner(string pgid, string where, string from, string to)
        {
            ApprovalTests.Sql("insert into products(compid,productid,productname) values('01','" + run + "A','Own A'),('01','" + run + "B','Own B')");
            try
            {
                SetQuery(pgid, "select productid, productname from products where " + where + " order by productid");
                string report = Open(pgid, out string html);
                string rows = Click(report, html, "Query", Range(from, to, run));
                Assert.Contains("<td>" + run + "A</td><td>Own A</td>", rows);
                Assert.Contains("<td>" + run + "B</td><td>Own B</td>", rows);
                string none = Click(report, html, "Query", Range(from, to, run + "Z"));
                Assert.Equal(EipFreePortalTests.Resource("No_Data_Found"), Alert(none));
            }
            finally
            {
                SetQuery(pgid, "");
                ApprovalTests.Sql("delete from products where productid like '" + run + "%'");
            }
        }

        // The report frame of the program, from the POR Reports menu through its container.
        string Open(string pgid, out string html)
        {
            EipFreePortalTests.Reply menu = EipFreePortalTests.Send("POST", "/EIPFREE/Default.aspx/getMenus",
                "{\"pid\":\"POR\",\"tbName\":\"apmodel\",\"apMenuCode\":\"03\"}", cookies, false);
            Match link = Regex.Match(Regex.Unescape(menu.Body), "loadpg\\('\\.\\./common/([^']*)','" + pgid + "'");
            Assert.True(link.Success, menu.Body);
            string container = Get("/common/" + link.Groups[1].Value + "?pgid=" + pgid);
            Match frame = Regex.Match(container, "name=\"report\"[^>]*src=\"\\.\\.([^\"]*)\"");
            Assert.True(frame.Success, container);
            string report = frame.Groups[1].Value.Replace("&amp;", "&");
            html = Get(report);
            return report;
        }

        // The criteria fields: a range from begin to this run's "Z", or one field.
        string[] Range(string from, string to, string begin)
        {
            return to == null ? new[] { from, begin } : new[] { from, begin, to, run + "Z" };
        }

        void SetQuery(string pgid, string sql)
        {
            string path = "/gen/ReportHead.aspx?pgid=" + pgid + "&pig=POR&gid=" + pgid;
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(path, Get(path), "Save", "qryfilter", sql)));
        }
    }
}
