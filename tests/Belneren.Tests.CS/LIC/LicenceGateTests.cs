/*
 * Checks the licence gate of the running site from outside with raw HTTP requests. The login page
 * must redirect an unactivated site to the activation page, and the licence web service, called
 * with a hand-built SOAP envelope, must answer false when no licence file is present.
 */
using System.IO;
using System.Net;
using System.Text;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.LIC
{
    // The licence gate on the running site (scripts/start.sh): the site is not activated, and no
    // licence file ships.
    public class LicenceGateTests
    {
        // 005 Login.aspx asks 017 iLicenseReader.isActivate and sends an unlicensed site to 019's page.
        [Fact]
        public void LoginPageSendsTheUnlicensedSiteToActivate()
        {
            var request = (HttpWebRequest)WebRequest.Create(EipFreePortalTests.Site + "/EIPFREE/Login.aspx");
            // Redirects are not followed, so the 302 and its Location header stay visible instead
            // of the activation page's own answer.
            request.AllowAutoRedirect = false;
            using (var response = (HttpWebResponse)request.GetResponse())
            {
                Assert.Equal(HttpStatusCode.Found, response.StatusCode);
                Assert.EndsWith("/gen/Activate.aspx", response.Headers["Location"]);
            }
        }

        // 007 ApLicense.asmx compares the machine's MAC with EIS/license.lix.
        [Fact]
        public void ValidateLicenseIsFalseWithoutALicenceFile()
        {
            var request = (HttpWebRequest)WebRequest.Create(EipFreePortalTests.Site + "/EIS/ApLicense.asmx");
            request.Method = "POST";
            request.ContentType = "text/xml; charset=utf-8";
            // The SOAPAction header and the body element's namespace must name the same operation
            // for the ASMX service to dispatch the call.
            request.Headers["SOAPAction"] = "\"http://tempuri.org/ValidateLicense\"";
            byte[] body = Encoding.UTF8.GetBytes(
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\">" +
                "<soap:Body><ValidateLicense xmlns=\"http://tempuri.org/\" /></soap:Body></soap:Envelope>");
            // The envelope has an empty ValidateLicense element because the operation takes no
            // arguments.
            using (Stream s = request.GetRequestStream()) s.Write(body, 0, body.Length);
            using (var response = request.GetResponse())
            using (var reader = new StreamReader(response.GetResponseStream()))
                Assert.Contains("<ValidateLicenseResult>false</ValidateLicenseResult>", reader.ReadToEnd());
        }
    }
}
