using System;
using System.Web;
using iMes = Belneren.Web.Utility.iMessage;
using System.IO;
namespace Belneren.Web.jsManager
{
    public class JsHttpModule : IHttpModule
    {
        #region IHttpModule 成员
        /// <summary>
        /// 实现IHttpModule接口的Init方法
        /// </summary>
        public void Init(HttpApplication ap)
        {
            ap.PreSendRequestHeaders += delegate { AppendJq(ap); };
        }
        // Runs for each request, just before its headers go out, so redirected and transferred
        // pages carry the header too.
        void AppendJq(HttpApplication ap)
        {
            string path = ap.Context.Request.FilePath;
            // Extension match ignores case, so .ASPX counts too; a path with no extension never
            // matches.
            if (System.IO.Path.GetExtension(path).ToLower() == ".aspx")
            {
                ap.Context.Response.AppendHeader("jq", "<script type=\"text/javascript\" src=\"~/common/jquery.js\"></script>");
                foreach (string headerName in ap.Context.Request.Headers.AllKeys)
                {
                    // Credential headers are left out of the log; header names compare without
                    // case.
                    if (string.Equals(headerName, "Cookie", StringComparison.OrdinalIgnoreCase)
                        || string.Equals(headerName, "Authorization", StringComparison.OrdinalIgnoreCase))
                    {
                        continue;
                    }
                    // Each remaining header is logged as name_value.
                    iMes.ErrMsgLog(headerName + "_" + ap.Context.Request.Headers[headerName]);
                }
            }
        }
        #endregion
        public void Dispose()
        {
        }
    }
}
