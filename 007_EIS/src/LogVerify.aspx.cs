/*
 * Handles a posted login form. It gets the store's connection string from storeid, stops if the IP
 * check for that store fails, and then verifies the user id and password. On success the browser
 * goes to MainOpen.aspx when LoginRedirect returns true. Otherwise a message says the books have
 * not been opened and the browser goes to the configured tourl page. Each failure shows a script
 * message box and then closes the window.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using System.Configuration;

namespace EIS
{
    public partial class LogVerify : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            string storeid = Request.Form["storeid"];
            string id = Request.Form["userid"];
            string passward = Request.Form["passward"];
            string pageurl = Request["page"];
            // Uses the first Accept-Language entry, lowercased, as the user's language.
            string UserLg = Request.UserLanguages[0].ToLower();
            // A setting value of "1" turns on single-user login for both the verification and the
            // redirect decision.
            string singlelogin = SystemSettings.GetSetting("singleuserlogin");
            string ConnectString = Login.getConnectString(storeid);
            if (!Login.checkIP(ConnectString,storeid))
            {
                iMessage.MsgBox(this, "受IP訪問限制，連接商家失敗！", "window.close();");
                return;
            }
            string compid = "", groupid = "", dbtype = "";
            // id is passed by ref, so LogVerify can replace it. The value it leaves behind is the
            // one given to LoginRedirect.
            if (!LoginUser.LogVerify(ref id, passward, UserLg, ConnectString, "", storeid, ref compid, ref groupid, ref dbtype, singlelogin=="1"))
            {
                iMessage.MsgBox(this, iMessage.GetString("Default_LoginError"), "window.close();");
                return;
            }
            if (LoginUser.LoginRedirect(id,UserLg,ConnectString,storeid, singlelogin=="1"))
            {
                string iscript = "document.location.href='MainOpen.aspx'";
                // The startup script runs when the client loads the response and moves the browser
                // to the main page.
                ClientScript.RegisterStartupScript( typeof(string), "s", iscript,true);
            }
            else
            {
                // JavaScriptStringEncode keeps the built URL valid inside the single-quoted script
                // string.
                iMessage.MsgBox(this, "您還沒有開帳請到開帳頁面開帳！", "document.location.href='" + HttpUtility.JavaScriptStringEncode(toUrlPath(pageurl)) + "'");
            }
        }

        /// <summary>
        /// Builds tourl with the store id and the given page appended as encoded parameters.
        /// Example: tourl "Open.aspx", StoreID "S1" and page "a b" give
        /// "Open.aspx?storeid=S1&amp;page=a+b". Request["StoreID"] checks the query string before
        /// the form.
        /// </summary>
        private string toUrlPath(string _SystemID)
        {
            string mainurl;
            mainurl = System.Configuration.ConfigurationManager.AppSettings["tourl"];
            mainurl = mainurl + "?storeid=" + HttpUtility.UrlEncode(Request["StoreID"])+"&page="+HttpUtility.UrlEncode(_SystemID);
            return mainurl;

        }
    }
}
