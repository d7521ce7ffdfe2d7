/*
 * Redirects every request to the root of the URL held in the EIP setting, carrying over the
 * incoming query string without any returnurl parameter.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace BelnerenEngineSln
{
    public partial class _Default : System.Web.UI.Page
    {
        protected HtmlForm Form1;

        protected void Page_Load(object sender, EventArgs e)
        {
            string EIPUrl = Belneren.Web.Utility.SystemSettings.GetSetting("EIP");
            string QueryString = "";

            foreach (string sKey in Request.QueryString.AllKeys)
            {
                // AllKeys holds null for a bare value such as ?flag, so such entries are dropped,
                // and returnurl is matched in any letter case.
                if (sKey != null && sKey.ToLower() != "returnurl")
                {
                    if (QueryString != "")
                    {
                        QueryString = QueryString + "&";
                    }
                    // Only values are URL-encoded, and a repeated key arrives comma-joined, so
                    // ?a=1&a=2 is forwarded as a=1%2c2.
                    QueryString = QueryString + sKey + "=" + HttpUtility.UrlEncode(Request.QueryString[sKey]);
                }
            }

            if (QueryString == "")
            {
                Response.Redirect(EIPUrl + "/");
            }
            else 
            {
                Response.Redirect(EIPUrl + "/?" + QueryString);
            }

        }
}
}
