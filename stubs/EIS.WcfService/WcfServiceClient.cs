// Stand-in for the client of the central message WCF service (EIS.WcfService.WcfServiceClient,
// the svcutil proxy that 007_EIS VerifySend.aspx uses to send the dynamic password by mail or SMS):
// the service is an outside server that is not in this repository and cannot be had here. Only the
// member that VerifySend calls. It sends nothing: each message (its id and the <ds> XML with
// <sendmail> or <sendsms>) is written as one line to common/tmp/Log/WcfService.log of the site.
using System;
using System.IO;

namespace EIS.WcfService
{
    public class WcfServiceClient
    {
        /// <summary>Hands one message (id = a Guid, xml = the message) to the service.</summary>
        public string SendMessage(string id, string xml)
        {
            string dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.Combine("common", Path.Combine("tmp", "Log")));
            Directory.CreateDirectory(dir);
            File.AppendAllText(Path.Combine(dir, "WcfService.log"),
                DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") + "\t" + id + "\t" + xml.Replace("\r", " ").Replace("\n", " ") + Environment.NewLine);
            return id;
        }
    }
}
