using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Net;

namespace DrareDor.FTP
{
    /// <summary>
    /// Files of a store on the FTP server named by the app setting "FtpServer" (host[:port]).
    /// Target is a path below the FTP root, e.g. "&lt;AppSysCode&gt;/&lt;StoreID&gt;/img/a.png".
    /// </summary>
    public static class UpLoader
    {
        /// <summary>
        /// Writes FileData to Target and returns the file's ftp:// address.
        /// </summary>
        public static string FtpUpload(string UID, string PWD, string Target, byte[] FileData)
        {
            FtpWebRequest request = Request(UID, PWD, Target, WebRequestMethods.Ftp.UploadFile);
            request.ContentLength = FileData.Length;
            using (Stream s = request.GetRequestStream())
            {
                s.Write(FileData, 0, FileData.Length);
            }
            using (request.GetResponse()) { }
            return request.RequestUri.ToString();
        }

        /// <summary>
        /// Names in the Target folder.
        /// </summary>
        public static string[] GetDirectory(string UID, string PWD, string Target)
        {
            return ReadLines(Request(UID, PWD, Target, WebRequestMethods.Ftp.ListDirectory));
        }

        /// <summary>
        /// Lines of the server's detailed listing of the Target folder.
        /// </summary>
        public static string[] GetDirectoryDetails(string UID, string PWD, string Target)
        {
            return ReadLines(Request(UID, PWD, Target, WebRequestMethods.Ftp.ListDirectoryDetails));
        }

        public static void NewDirectory(string UID, string PWD, string Target)
        {
            using (Request(UID, PWD, Target, WebRequestMethods.Ftp.MakeDirectory).GetResponse()) { }
        }

        private static FtpWebRequest Request(string UID, string PWD, string Target, string Method)
        {
            FtpWebRequest request = (FtpWebRequest)WebRequest.Create("ftp://" + ConfigurationManager.AppSettings["FtpServer"] + "/" + Target);
            request.Method = Method;
            request.Credentials = new NetworkCredential(UID, PWD);
            return request;
        }

        private static string[] ReadLines(FtpWebRequest request)
        {
            List<string> lines = new List<string>();
            using (WebResponse response = request.GetResponse())
            using (StreamReader reader = new StreamReader(response.GetResponseStream()))
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    if (line != "") lines.Add(line);
                }
            }
            return lines.ToArray();
        }
    }
}
