using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Web;
using Belneren.Tests.EIPFREE;
using Belneren.Tests.Jobs029;
using Xunit;

namespace Belneren.Tests.CRM
{
    // The internal mail of /CRM/ (003, CRM010303) on the running site, behind the login as the seeded
    // admin: a mail written on CRM010303New reaches the inbox, opens on the reader and is kept in the
    // sent box.
    public class MailTests
    {
        readonly CookieContainer cookies = EipFreePortalTests.LoggedIn();
        readonly string run = Guid.NewGuid().ToString("N").Substring(0, 8);

        string Get(string path)
        {
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("GET", path, null, cookies, false);
            Assert.Equal(200, r.Status);
            return r.Body;
        }

        // Posts the page back with its view state and the given fields (a button's name and text press it).
        string Post(string path, string html, params string[] fields)
        {
            var form = new StringBuilder("__EVENTTARGET=&__EVENTARGUMENT=");
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"(__\\w+)\" id=\"__\\w+\" value=\"([^\"]*)\""))
                if (!m.Groups[1].Value.StartsWith("__EVENT"))
                    form.Append("&" + m.Groups[1].Value + "=" + HttpUtility.UrlEncode(HttpUtility.HtmlDecode(m.Groups[2].Value)));
            for (int i = 0; i < fields.Length; i += 2)
                form.Append("&" + HttpUtility.UrlEncode(fields[i]) + "=" + HttpUtility.UrlEncode(fields[i + 1]));
            EipFreePortalTests.Reply r = EipFreePortalTests.Send("POST", path, form.ToString(), cookies, false, "application/x-www-form-urlencoded");
            Assert.Equal(200, r.Status);
            return r.Body;
        }

        // The text of the last iMessage.MsgBox of the page.
        static string Message(string html)
        {
            MatchCollection m = Regex.Matches(html, "errmsg\\d+=\"((?:[^\"\\\\]|\\\\.)*)\"");
            return m.Count == 0 ? "" : m[m.Count - 1].Groups[1].Value;
        }

        // Sends an internal mail to admin with a copy in the sent box; returns the page's answer.
        string Send(string title)
        {
            const string page = "/CRM/CRM010303New.aspx";
            string html = Get(page);
            Match admin = Regex.Match(html, "iValue=\"admin\"[^>]* name=\"(rcuserid\\$\\d+)\"");
            Assert.True(admin.Success, "admin is offered as a receiver");
            string guid = Regex.Match(html, "value=\"([^\"]*)\" name=\"GUIDTxt\"").Groups[1].Value;
            return Message(Post(page, html, "MailType", "01", "isSave", "on", admin.Groups[1].Value, "on",
                                "title", title, "memo", "body " + run, "GUIDTxt", guid, "SendBtn", "send"));
        }

        [Fact]
        public void AnInternalMailReachesTheInboxOpensAndIsKeptInTheSentBox()
        {
            string title = "mail " + run;
            Assert.Equal("發送完成！", Send(title));

            Match link = Regex.Match(Get("/CRM/CRM010303In.aspx"), "javascript:readerMail\\((\\d+)\\)\">" + title + "<");
            Assert.True(link.Success, "the mail is in the inbox");
            string reader = Get("/CRM/CRM010303Reader.aspx?SentOrIN=IN&MailId=" + link.Groups[1].Value);
            Assert.Contains("value=\"" + title + "\"", reader);
            Assert.Contains("body " + run, reader);
            Assert.Contains("value=\"Administrator\"", reader);

            Assert.Matches("readerMail\\(\\d+\\)\">" + title + "<", Get("/CRM/CRM010303Sent.aspx"));
        }

        [Fact]
        public void AMailWithoutTitleIsRefused()
        {
            Assert.Equal("郵件[主旨]必須要有内容！", Send(" "));
        }

        // An outside mail to a list with a space after its comma reaches every address of the list.
        [Fact]
        public void AnOutsideMailReachesEachAddressOfItsList()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Task<string> received = Task.Run(() => ProcessDataTests.ReceiveOneMail(listener));
            try
            {
                const string settings = "/CRM/CRM010303Set.aspx";
                Post(settings, Get(settings), "mail", "admin@example.test", "mailuser", "", "mailpwd", "",
                     "mailsmtp", "127.0.0.1", "mailport", ((IPEndPoint)listener.LocalEndpoint).Port.ToString(), "OKBtn", "存檔");
                const string page = "/CRM/CRM010303New.aspx";
                string html = Get(page);
                string guid = Regex.Match(html, "value=\"([^\"]*)\" name=\"GUIDTxt\"").Groups[1].Value;
                html = Post(page, html, "MailType", "02", "rcusertext", "a" + run + "@example.test, b" + run + "@example.test",
                            "title", "Offer " + run, "memo", "body " + run, "GUIDTxt", guid, "SendBtn", "send");
                Assert.True(received.Wait(10000), html);
                Assert.Contains("RCPT TO:<a" + run + "@example.test>", received.Result);
                Assert.Contains("RCPT TO:<b" + run + "@example.test>", received.Result);
            }
            finally
            {
                listener.Stop();
            }
        }

        [Fact]
        public void TickedMailsAreDeletedFromTheInbox()
        {
            string title = "gone " + run;
            Send(title);
            const string page = "/CRM/CRM010303In.aspx";
            string html = Get(page);
            string id = Regex.Match(html, "javascript:readerMail\\((\\d+)\\)\">" + title + "<").Groups[1].Value;
            html = Post(page, html, "delRecord", id, "DelBtn", "x");
            Assert.DoesNotContain(">" + title + "<", html);
            // nothing ticked: the box stays as it is
            Assert.Contains("CRM010303In", Post(page, Get(page), "DelBtn", "x"));
        }

        // The mails of another user stay in their boxes and open neither on the reader nor as a reply,
        // whatever ids are posted.
        [Fact]
        public void AnotherUsersMailIsNotDeletedFromTheInbox()
        {
            object id = Belneren.Tests.WorkFlow.ApprovalTests.Sql("insert into crmmails(title,senduser,rcuser) values('kept " + run + "','admin','other" + run + "') returning mailid");
            const string page = "/CRM/CRM010303In.aspx";
            Post(page, Get(page), "delRecord", id.ToString(), "DelBtn", "x");
            Assert.Equal("kept " + run, Belneren.Tests.WorkFlow.ApprovalTests.Sql("select title from crmmails where mailid=" + id));
        }

        [Fact]
        public void AnotherUsersSentMailIsNotDeletedFromTheSentBox()
        {
            object id = Belneren.Tests.WorkFlow.ApprovalTests.Sql("insert into crmsentmails(title,senduser,rcuser) values('kept " + run + "','other" + run + "','admin') returning backupid");
            const string page = "/CRM/CRM010303Sent.aspx";
            Post(page, Get(page), "delRecord", id.ToString(), "DelBtn", "x");
            Assert.Equal("kept " + run, Belneren.Tests.WorkFlow.ApprovalTests.Sql("select title from crmsentmails where backupid=" + id));
        }

        [Fact]
        public void AnotherUsersMailDoesNotOpen()
        {
            object id = Belneren.Tests.WorkFlow.ApprovalTests.Sql("insert into crmmails(title,senduser,rcuser) values('theirs " + run + "','admin','other" + run + "') returning mailid");
            Assert.DoesNotContain("theirs " + run, Get("/CRM/CRM010303Reader.aspx?SentOrIN=IN&MailId=" + id));
            Assert.DoesNotContain("theirs " + run, Get("/CRM/CRM010303New.aspx?SentOrIN=IN&MailID=" + id));
        }

        // The upload form of a mail's attachments (UploadHttpModule takes the file).
        string UploadForm(string guid)
        {
            return Get("/CRM/UploadFile.aspx?tablename=crmmailsfile&sessionid=" + guid);
        }

        // Posts the upload form back with a file of the given name and text as the browser does.
        EipFreePortalTests.Reply PostFile(string guid, string form, string name, string text)
        {
            string boundary = "----" + run;
            var body = new StringBuilder();
            foreach (Match m in Regex.Matches(form, "<input type=\"hidden\" name=\"(\\w+)\" id=\"\\w+\" value=\"([^\"]*)\""))
                body.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + m.Groups[1].Value + "\"\r\n\r\n" + HttpUtility.HtmlDecode(m.Groups[2].Value) + "\r\n");
            body.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"UpBtn\"\r\n\r\nx\r\n");
            body.Append("--" + boundary + "\r\nContent-Disposition: form-data; name=\"m_file\"; filename=\"" + name + "\"\r\nContent-Type: text/plain\r\n\r\n" + text + "\r\n--" + boundary + "--\r\n");
            return EipFreePortalTests.Send("POST", "/CRM/UploadFile.aspx?tablename=crmmailsfile&sessionid=" + guid, body.ToString(), cookies, false, "multipart/form-data; boundary=" + boundary);
        }

        // Uploads a file of the given text; returns the stored name and number the page hands back.
        Match Upload(string guid, string form, string text)
        {
            EipFreePortalTests.Reply r = PostFile(guid, form, "a.txt", text);
            Match back = Regex.Match(r.Body, "\"returnValue\",\"([^\"]+)__@@__(\\d+)\"");
            Assert.True(back.Success, r.Body);
            return back;
        }

        [Fact]
        public void AnUploadedAttachmentGoesWithTheMailAndDownloads()
        {
            const string page = "/CRM/CRM010303New.aspx";
            string html = Get(page);
            string guid = Regex.Match(html, "value=\"([^\"]*)\" name=\"GUIDTxt\"").Groups[1].Value;
            Match back = Upload(guid, UploadForm(guid), "file " + run);

            // the page lists it on its next postback, and it downloads as it was sent
            Assert.Contains(">" + back.Groups[1].Value + "<", Post(page, html, "GUIDTxt", guid, "MailType", "01"));
            Assert.Equal("file " + run, Get("/CRM/DownFile.aspx?sessionid=" + guid + "&bodyno=" + back.Groups[2].Value));
        }

        // Two attachments sent in the same second are kept apart: each downloads as it was sent.
        [Fact]
        public void TwoAttachmentsSentInOneSecondBothDownloadAsSent()
        {
            string guid = Guid.NewGuid().ToString();
            string first = UploadForm(guid), second = UploadForm(guid);
            System.Threading.Thread.Sleep(1000 - DateTime.Now.Millisecond);
            Match a = Upload(guid, first, "first " + run), b = Upload(guid, second, "second " + run);
            Assert.Equal("first " + run, Get("/CRM/DownFile.aspx?sessionid=" + guid + "&bodyno=" + a.Groups[2].Value));
            Assert.Equal("second " + run, Get("/CRM/DownFile.aspx?sessionid=" + guid + "&bodyno=" + b.Groups[2].Value));
        }

        // A file of a kind the page refuses (a settings file) is not kept in the site's folder under its
        // own kind: what the upload keeps meanwhile (TempUpload/<UploadID>/) is named by the upload.
        [Fact]
        public void ARefusedAttachmentIsNotKeptUnderItsOwnKind()
        {
            string guid = Guid.NewGuid().ToString(), form = UploadForm(guid);
            string id = Regex.Match(form, "name=\"UploadID\" id=\"UploadID\" value=\"([^\"]*)\"").Groups[1].Value;
            Assert.Equal("上傳失敗！", Message(PostFile(guid, form, "settings.config", "file " + run).Body));
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!System.IO.File.Exists(System.IO.Path.Combine(dir, "Belneren.sln"))) dir = System.IO.Path.GetDirectoryName(dir.TrimEnd('/', '\\'));
            dir = System.IO.Path.Combine(dir, "out", "site", "CRM", "TempUpload", id);
            Assert.True(System.IO.Directory.Exists(dir), dir);
            Assert.Empty(System.IO.Directory.GetFiles(dir, "*.config"));
        }

        // A received mail made a business opportunity (商機) on the reader is kept as a document of kind SJ
        // with the mail's title; a mail that does not exist makes none.
        [Fact]
        public void AMailMadeABusinessOpportunityIsKept()
        {
            string title = "deal " + run;
            Send(title);
            string id = Regex.Match(Get("/CRM/CRM010303In.aspx"), "javascript:readerMail\\((\\d+)\\)\">" + title + "<").Groups[1].Value;
            string reader = "/CRM/CRM010303Reader.aspx?SentOrIN=IN&MailId=" + id;
            Assert.Equal("單據已生成!", Message(Post(reader, Get(reader), "SJBtn", "商機")));
            Assert.Equal("SJ", Belneren.Tests.WorkFlow.ApprovalTests.Sql("select kind from crmcase where mailid = " + id + " and title = '" + title + "'"));
            reader = "/CRM/CRM010303Reader.aspx?SentOrIN=IN&MailId=0";
            Assert.Contains("郵件不存在", Message(Post(reader, Get(reader), "SJBtn", "商機")));
        }

        // The contact picker shows the seeded contact groups with their contacts; the query handler of
        // the part answers.
        [Fact]
        public void ContactTreeShowsItsGroupsAndTheQueryHandlerAnswers()
        {
            string html = Get("/CRM/CRM010303Con.aspx");
            Assert.Contains("同事", html);
            Assert.Contains(">admin<", html);
            Get("/CRM/QueryHandle.ashx");
        }
    }
}
