using System.Net;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.JsManager020
{
    public class JsHandlerTests
    {
        // /js.axd is answered by 020's handler and pages still open beside its module (both registered
        // in the site's web.config).
        [Fact]
        public void JsAxdIsAnsweredByItsHandler()
        {
            Assert.Equal(200, EipFreePortalTests.Send("GET", "/js.axd", null, new CookieContainer(), false).Status);
            Assert.Equal(200, EipFreePortalTests.Send("GET", "/gen/Activate.aspx", null, new CookieContainer(), false).Status);
        }
    }
}
