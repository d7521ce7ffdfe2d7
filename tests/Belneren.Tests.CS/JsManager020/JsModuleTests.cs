using System;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Belneren.Tests.EIPFREE;
using Xunit;

namespace Belneren.Tests.JsManager020
{
    // 020's JsHttpModule (registered in the site's web.config) on the running site: every .aspx response
    // carries its jq header, the login page's (which sends the unlicensed site on to the activation page)
    // and the desktop's behind the login, while many come at once (4 at a time is all this client gets
    // through quickly); each of their requests' headers goes once to each of the site's logs (017
    // iMessage.ErrMsgLog: common/tmp/Log/yyyyMMdd.xml and common/tmp/yyyyMMdd.log), the Cookie not.
    public class JsModuleTests
    {
        [Fact]
        public void EachAspxResponseCarriesTheJqHeaderAndItsRequestHeadersAreLogged()
        {
            ServicePointManager.DefaultConnectionLimit = 4;
            CookieContainer cookies = EipFreePortalTests.LoggedIn();
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, "Belneren.sln"))) dir = Path.GetDirectoryName(dir.TrimEnd('/', '\\'));
            string tmp = Path.Combine(dir, "out", "site", "common", "tmp"), day = DateTime.Now.ToString("yyyyMMdd");
            string[] logs = { Path.Combine(tmp, "Log", day + ".xml"), Path.Combine(tmp, day + ".log") };
            long[] starts = Array.ConvertAll(logs, log => new FileInfo(log).Length);

            var replies = new EipFreePortalTests.Reply[1200];
            Parallel.For(0, replies.Length, new ParallelOptions { MaxDegreeOfParallelism = 4 }, i => replies[i] = i % 10 == 0
                ? EipFreePortalTests.Send("GET", "/EIPFREE/Default.aspx", null, cookies, false)
                : EipFreePortalTests.Send("GET", "/EIPFREE/Login.aspx", null, new CookieContainer(), false));
            foreach (EipFreePortalTests.Reply r in replies)
                Assert.Equal("<script type=\"text/javascript\" src=\"~/common/jquery.js\"></script>", r.Headers["jq"]);
            Assert.Null(EipFreePortalTests.Send("GET", "/js.axd", null, cookies, false).Headers["jq"]);

            for (int f = 0; f < logs.Length; f++)
            {
                byte[] all = File.ReadAllBytes(logs[f]);
                string added = Encoding.UTF8.GetString(all, (int)starts[f], all.Length - (int)starts[f]);
                foreach (string header in new[] { "Accept-Language_zh-tw", "Host_127.0.0.1" })
                    Assert.Equal(replies.Length, Regex.Matches(added, "\\W" + Regex.Escape(header) + "\\W").Count);
                Assert.DoesNotContain("Cookie_", added);
            }
        }
    }
}
