/*
 * Drives three module features over HTTP with the shared login cookies and this run's key: an
 * asset's custody lines, outside mail, and the store SSO check. The custody test finds the head
 * form from the menu's frames, then the body form and grid from the script the opened head form
 * writes, saves two lines and reads them back. The mail test stores the loopback listener as the
 * SMTP server through the settings page before sending, and reuses the job tests' one-message SMTP
 * server to see the envelope. The SSO test reads two redirects without following them, checking
 * each Location.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Web;
using Belneren.Tests.EIPFREE;
using Belneren.Tests.Jobs029;
using Xunit;

namespace Belneren.Tests.ModuleJobs
{
    // The ASS custody lines and the CRM outside mail, each from the EIPFREE menu
    // through its container, and the SSO check of the store portal, on the running site as the seeded admin.
    public class ModuleJobTests : ModulePageTests
    {
        [Fact]
        public void TwoCustodyLinesOfAnAssetAreSavedListedAndOpened()
        {
            // Frames fails the test if the ASS menu has no link for ass0102; the body form frame
            // starts on the line form.
            var frames = Frames("ASS", "01", "ass0102");
            Assert.StartsWith("/ASS/ass0102bf.aspx?", frames["bodyform"]);
            string means = "C" + run;
            string head = frames["headform"];
            Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(head, Get(head), "Save",
                "compid", "01", "meansid", means, "meansname", "Desk " + run, "qty", "1", "purchasedate", "2026/01/15",
                "codeuni", "01", "codeasv", "01", "codeasw", "01", "codeasc", "01")));

            // the asset opened in the head form (as its grid's link opens it) hands its keys on to the body frames
            string form = Get("/ASS/ass0102f.aspx?compid=01&meansid=" + means);
            // The head form writes script pointing the bodyform and bodygrid frames at addresses
            // carrying the asset's keys; they are scraped rather than built, so the test follows
            // what the page hands on.
            string line = Regex.Match(form, "getElementById\\('bodyform'\\);if\\(f\\)\\{f\\.src='(/ASS/ass0102bf\\.aspx\\?[^']*)'").Groups[1].Value;
            string grid = Regex.Match(form, "getElementById\\('bodygrid'\\);if\\(f\\)\\{f\\.src='(/ASS/ass0102bg\\.aspx\\?[^']*)'").Groups[1].Value;
            // An empty address means the script did not match; the page html becomes the failure
            // message.
            Assert.True(line != "" && grid != "", form);
            // Two lines, bodyno 1 and 2, each with its own codeasw and codeasc value, so the grid
            // and the reopened line can tell them apart.
            foreach (string[] l in new[] { new[] { "1", "01", "01" }, new[] { "2", "02", "02" } })
            {
                string blank = Get(line);
                // Even a blank line form must already carry the asset key in its hidden meansid.
                Assert.Contains("id=\"meansid\" type=\"hidden\" value=\"" + means + "\"", blank);
                Assert.Equal(EipFreePortalTests.Resource("Save_Success"), Alert(Click(line, blank, "Save",
                    "compid", "01", "meansid", means, "bodyno", l[0], "deptid", "", "codeasw", l[1], "codeasc", l[2], "userid", "admin")));
            }

            string lines = Get(grid);
            // Each grid link carries the full key, compid, meansid and bodyno, with its ampersands
            // HTML-encoded.
            Assert.Contains("href=\"ass0102bf.aspx?compid=01&amp;meansid=" + means + "&amp;bodyno=1\"", lines);
            Assert.Contains("href=\"ass0102bf.aspx?compid=01&amp;meansid=" + means + "&amp;bodyno=2\"", lines);
            Assert.Contains("倉庫", lines);
            string second = Get("/ASS/ass0102bf.aspx?compid=01&meansid=" + means + "&bodyno=2");
            Assert.Contains("<option selected=\"selected\" value=\"02\">倉庫</option>", second);
            Assert.Contains("<option selected=\"selected\" value=\"admin\">", second);
        }

        [Fact]
        public void OutsideMailReachesTheSmtpServerOfTheMailSettings()
        {
            // The batch frame of CRM010303 is the mail box page, whose buttons open the settings
            // and new-mail pages.
            string mails = Frames("CRM", "01", "CRM010303")["batch"];
            string box = Get(mails);
            Assert.Contains("showBox('CRM010303Set.aspx')", box);
            Assert.Contains("showBox('CRM010303New.aspx')", box);

            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            // The server task is started before any send; the finally stops the listener even when
            // a step fails, which also ends a pending accept.
            Task<string> received = Task.Run(() => ProcessDataTests.ReceiveOneMail(listener));
            try
            {
                const string settings = "/CRM/CRM010303Set.aspx";
                // Posted with no event target: the OKBtn field alone names the submit button, as a
                // browser sends it.
                Post(settings, Get(settings), "", "", "mail", "admin@example.test", "mailuser", "", "mailpwd", "",
                     "mailsmtp", "127.0.0.1", "mailport", ((IPEndPoint)listener.LocalEndpoint).Port.ToString(), "OKBtn", "存檔");

                const string page = "/CRM/CRM010303New.aspx";
                string html = Get(page);
                // The GUIDTxt value of the new-mail page must come back with the send post.
                string guid = Regex.Match(html, "value=\"([^\"]*)\" name=\"GUIDTxt\"").Groups[1].Value;
                html = Post(page, html, "", "", "MailType", "02", "rcusertext", "buyer" + run + "@example.test",
                            "title", "Offer " + run, "memo", "body " + run, "GUIDTxt", guid, "SendBtn", "send");
                // If no mail arrives within ten seconds, the reply's html is shown as the failure
                // message.
                Assert.True(received.Wait(10000), html);
                // MAIL FROM shows the sender came from the saved settings, RCPT TO shows the typed
                // recipient.
                Assert.Contains("MAIL FROM:<admin@example.test>", received.Result);
                Assert.Contains("RCPT TO:<buyer" + run + "@example.test>", received.Result);
            }
            finally
            {
                listener.Stop();
            }
        }

        // Without a login the check sends the store to the store login page of the settings; with a key it
        // asks the SSO Store service (its stand-in), whose refusal goes to the error page of the settings.
        [Fact]
        public void CheckSsoShowsTheRefusalOfTheStoreService()
        {
            // Without jky the check answers 302 to the store login, with storeid equal to the uid
            // passed and a jgo return value.
            EipFreePortalTests.Reply login = EipFreePortalTests.Send("GET", "/EIS/CheckSSO.aspx?sys=EIS&uid=01", null, cookies, false);
            Assert.Equal(302, login.Status);
            Assert.StartsWith("/EIS/default.aspx?sys=EIS&storeid=01&jgo=", login.Location);

            // With a key the service refuses; its code and message come back URL-encoded in the
            // error address's query.
            EipFreePortalTests.Reply check = EipFreePortalTests.Send("GET", "/EIS/CheckSSO.aspx?sys=EIS&uid=01&jky=K" + run, null, cookies, false);
            Assert.Equal(302, check.Status);
            Assert.Equal("/EIS/CheckSSO.aspx?code=SSO_1002&title=/EIS/CheckSSO.aspx&msg=" +
                         HttpUtility.UrlEncode("SSO Store service is not available here."), check.Location);
            // The error page shows the code and message together in one div.
            Assert.Contains("<div>SSO_1002 SSO Store service is not available here.</div>", Get(check.Location));
        }
    }
}
