/*
 * Sends every request straight to Login.aspx, passing on the apid request value URL-encoded and
 * ending the response so nothing else runs.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace EIPFREE
{
    public class EIPPADDefault : System.Web.UI.Page
    {
        protected HtmlHead Head1;
        protected HtmlForm form1;
        protected void Page_Load(object sender, EventArgs e)
        {
            Response.Redirect("Login.aspx?apid="+HttpUtility.UrlEncode(Request["apid"]), true);
        }
    }
}
