using System.Text.RegularExpressions;
using Belneren.Tests.S1;
using Xunit;

namespace Belneren.Tests.P1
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
            EipFreePortalTests.Reply menu = EipFreePortalTests.Send("POST", "/EIPFREE/Default.aspx/getMenus",
                "{\"pid\":\"POR\",\"tbName\":\"apmodel\",\"apMenuCode\":\"03\"}", cookies, false);
            Match link = Regex.Match(Regex.Unescape(menu.Body), "loadpg\\('\\.\\./common/([^']*)','" + pgid + "'");
            Assert.True(link.Success, menu.Body);
            string container = Get("/common/" + link.Groups[1].Value + "?pgid=" + pgid);
            Match frame = Regex.Match(container, "name=\"report\"[^>]*src=\"\\.\\.([^\"]*)\"");
            Assert.True(frame.Success, container);
            string report = frame.Groups[1].Value.Replace("&amp;", "&");
            string html = Get(report);
            Assert.Contains("id=\"iReport1\"", html);
            Assert.Equal(EipFreePortalTests.Resource("NotSettingSql"), Alert(Click(report, html, "Query")));
        }
    }
}
