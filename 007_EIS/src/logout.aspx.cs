/*
 * Logs the current user out: writes an E login-log entry, removes the user from the online list,
 * and signs out of forms authentication if the user is authenticated. Each step swallows its own
 * exceptions, so the closing script for the top window is always registered.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

namespace EIS
{
	public partial class Logout : System.Web.UI.Page
	{
		protected void Page_Load(object sender, EventArgs e)
		{
			try
			{
				string userid = Belneren.Web.Business.LoginUser.Userid;
				EisShare.WriteLoginLog(userid, "E",false);
				Belneren.Web.Business.LoginUser.RemoveUserOnline();
			}
			catch (Exception){}

			try
			{
                if (System.Web.HttpContext.Current.User.Identity.IsAuthenticated)
                {
                    System.Web.Security.FormsAuthentication.SignOut();
                }
			}
			catch (Exception){}
			
            ClientScript.RegisterStartupScript(typeof(string), "closed", "top.close();", true);
		}
	}
}
