/*
 * Ends a session: it reads the user's application id, drops the online-user record, signs out of
 * forms authentication, then sends the browser's top window back to the login page for that
 * application.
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
    public class Logout : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected void Page_Load(object sender, EventArgs e)
        {
            string sapid = "";
            string suserid = "";
            // Any failure here is swallowed, so sign-out and the redirect still run, with sapid
            // left empty.
            try
            {
                suserid = Belneren.Web.Business.LoginUser.Userid;
                sapid = Belneren.Web.Business.LoginUser.ApplicationId;
                Belneren.Web.Business.LoginUser.RemoveUserOnline();
            }
            catch
            {
            }
            try
            {
                if (HttpContext.Current.User.Identity.IsAuthenticated)
                {
                    FormsAuthentication.SignOut();
                }
            }
            catch { }
            // Setting top.document moves the whole window, not just the frame this page sits in.
            this.ClientScript.RegisterStartupScript( typeof( string ), "closed", "top.document.location.href='Login.aspx?apid=" + sapid + "&page=erp';", true ); 
        }
    }
}
