using System.Net;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.EngineSln028
{
    public class WebFormTests
    {
        // The developer page /WebForm1.aspx of the running site lists the primary-key columns of
        // websetmodelfunctionstore.
        [Fact]
        public void WebForm1ListsThePrimaryKeyOfTheFunctionStore()
        {
            using (WebClient web = new WebClient())
            {
                string body = web.DownloadString(EipFreePortalTests.Site + "/WebForm1.aspx");
                Assert.Contains("functionid<br>pgid<br>storeid<br>", body);
            }
        }
    }
}
