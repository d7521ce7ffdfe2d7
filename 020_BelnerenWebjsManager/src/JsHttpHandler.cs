/*
 * Handles each HTTP request by passing its file path to iMes.ErrMsgLog, without writing anything
 * to the response.
 */
using System.Web;
using iMes = Belneren.Web.Utility.iMessage;
namespace Belneren.Web.jsManager
{
    public class JsHttpHandler : IHttpHandler
    {
        internal const string ResourceHandlerPageName = "js.axd";

        #region IHttpHandler 成员

        public void ProcessRequest(HttpContext context)
        {
            iMes.ErrMsgLog(context.Request.FilePath);
        }

        public bool IsReusable
        {
            // ASP.NET may reuse one instance across requests, since the handler keeps no
            // per-request fields.
            get { return true; }
        }

        #endregion IHttpHandler 成员
    }
}
