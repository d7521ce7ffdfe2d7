using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using BelnerenWebBusiness;
using Xunit;

namespace Belneren.Tests.Jobs029
{
    public class ProcessDataTests
    {
        // A job with a sendmail element sends its mail through the SMTP server of 009's settings
        // (here a one-message SMTP listener of the test on 127.0.0.1).
        [Fact]
        public void SendMailJobSendsTheMail()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Task<string> received = Task.Run(() => ReceiveOneMail(listener));
            ZendaZa.SystemSettings.SaveSetting("mailsmtp", "127.0.0.1");
            ZendaZa.SystemSettings.SaveSetting("mailport", ((IPEndPoint)listener.LocalEndpoint).Port.ToString());
            ZendaZa.SystemSettings.SaveSetting("mail", "jobs@example.test");

            new ProcessData("<job><sendmail><mailtitle>Job done</mailtitle><mailto>user@example.test</mailto>" +
                "<mailmemo>The import has finished.</mailmemo></sendmail></job>").Start();

            Assert.True(received.Wait(10000));
            listener.Stop();
            Assert.Contains("RCPT TO:<user@example.test>", received.Result);
            Assert.Contains("Subject: Job done", received.Result);
            Assert.Contains("The import has finished.", received.Result);
        }

        internal static string ReceiveOneMail(TcpListener listener)
        {
            StringBuilder all = new StringBuilder();
            using (TcpClient client = listener.AcceptTcpClient())
            using (StreamReader reader = new StreamReader(client.GetStream()))
            using (StreamWriter writer = new StreamWriter(client.GetStream()))
            {
                writer.AutoFlush = true;
                writer.Write("220 test\r\n");
                bool data = false;
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    all.AppendLine(line);
                    if (data)
                    {
                        if (line == ".") { data = false; writer.Write("250 ok\r\n"); }
                    }
                    else if (line.StartsWith("DATA")) { data = true; writer.Write("354 go\r\n"); }
                    else if (line.StartsWith("QUIT")) { writer.Write("221 bye\r\n"); break; }
                    else writer.Write("250 ok\r\n");
                }
            }
            return all.ToString();
        }
    }
}
