/*
 * A diagnostic page for single sign-on that echoes the sys and uid request parameters and several
 * values, then takes one of three paths. If both parameters are absent, it dumps the member seen
 * by the parameterless ssoMember constructor. Otherwise it builds a member from uid and sys, dumps
 * it if it is an admin, and calls Login() if not. ShowData writes the member's fields into the
 * response as HTML, DelCookie expires a named cookie, and the button logs the current member out.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using DorviRix;
using System.Configuration;

namespace EIS
{
    public partial class CheckSSO : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            string 系統編號= Request.Params["sys"];
            string 會員帳號 = Request.Params["uid"];

            // Request values are HTML-encoded before being echoed into the page.
            Response.Write(string.Format("傳入 sys = {0}, uid = {1}", HttpUtility.HtmlEncode(系統編號), HttpUtility.HtmlEncode(會員帳號))); Response.Write("<br/>");

            // Only CookieExpires comes from AppSettings, and it is written unencoded; the next
            // four labelled values are read from Request.Params (query string, form, cookies or
            // server variables), not from configuration.
            Response.Write(string.Format("設定 SSO/CookieExpires ={0}", ConfigurationManager.AppSettings["SSO/CookieExpires"])); Response.Write("<br/>");
            Response.Write(string.Format("設定 SSO/Certificate ={0}", HttpUtility.HtmlEncode(Request.Params["SSO/Store/Certificate"]))); Response.Write("<br/>");
            Response.Write(string.Format("設定 SSO/Store/Data ={0}", HttpUtility.HtmlEncode(Request.Params["SSO/Store/Data"]))); Response.Write("<br/>");
            Response.Write(string.Format("設定 justgogo/loginsys ={0}", HttpUtility.HtmlEncode(Request.Params["justgogo/loginsys"]))); Response.Write("<br/>");
            Response.Write(string.Format("設定 justgogo/loginid ={0}", HttpUtility.HtmlEncode(Request.Params["justgogo/loginid"]))); Response.Write("<br/>");




            // The current-session branch runs only when both values are missing or empty; if just
            // one is given, both are passed on to the constructor, the missing one as null or
            // empty.
            if ((string.IsNullOrEmpty(會員帳號)) && (string.IsNullOrEmpty(系統編號)))
            {
                DorviRix.ssoMember MyClass = new DorviRix.ssoMember(); ShowData("目前登入的值", MyClass);
                return;
            }
            DorviRix.ssoMember sso = new DorviRix.ssoMember(會員帳號, 系統編號);
            // For an admin, the hyperlink both shows and targets the logout page before the
            // details are dumped; for anyone else, Login() decides what the response does.
            if (sso.IsAdmin)
            {
                HyperLink1.NavigateUrl = this.HyperLink1.Text = sso.LogoutPage;
                ShowData("明細資料", sso);                
            }
            else
            {
                sso.Login();
            }
        }


        /// <summary>
        /// Any cookie of this name that the browser sent is first removed from the outgoing
        /// collection. In every case a blank replacement with a past expiry is then added, which
        /// tells the browser to discard its copy.
        /// </summary>
        public void DelCookie(string Name)
        {
            HttpCookie cookie = Request.Cookies.Get(Name);
            if (cookie != null)
            {
                Response.Cookies.Remove(Name);
            }
            cookie = new HttpCookie(Name, "");
            //如果要清除cookie，就将时间设置早于当前时间 
            cookie.Expires = DateTime.Now.AddDays(-1);
            Response.Cookies.Add(cookie);
        }

        /// <summary>
        /// Writes a banner framed by two 50-character '=' rules, then one labelled line per member
        /// field, inserted without HTML encoding; '-' rules separate the contact block from the
        /// licence lines.
        /// </summary>
        private void ShowData(string title, DorviRix.ssoMember sso)
        {
            Response.Write(string.Format("{0}<br/>", new string('=', 50)));
            Response.Write(string.Format("以下是來自於 <font color='red'>{0}</font> 的資訊<br/>", title));
            Response.Write(string.Format("{0}<br/>", new string('=', 50)));
            Response.Write(string.Format("<font color='red'>帳號(email)：{0}</font><br/>", sso.Data.StoreEmail));
            Response.Write(string.Format("登入成功否：{0}<br/>", sso.IsLogin));
            Response.Write(string.Format("{0}<br/>", new string('-', 50)));
            Response.Write(string.Format("地址：{0}<br/>", sso.Data.Address));
            Response.Write(string.Format("統一編號：{0}<br/>", sso.Data.BusinessID));
            Response.Write(string.Format("負責人：{0}<br/>", sso.Data.Chairman));
            Response.Write(string.Format("顯示名稱：{0}<br/>", sso.Data.DisplayTitle));
            Response.Write(string.Format("電子郵件：{0}<br/>", sso.Data.Email));
            Response.Write(string.Format("英譯地址：{0}<br/>", sso.Data.EngAddress));
            Response.Write(string.Format("英文名稱：{0}<br/>", sso.Data.EngName));
            Response.Write(string.Format("傳真：{0}<br/>", sso.Data.Fax));
            Response.Write(string.Format("傳真2：{0}<br/>", sso.Data.Fax1));
            Response.Write(string.Format("全銜：{0}<br/>", sso.Data.FullName));
            Response.Write(string.Format("LOGO：{0}<br/>", sso.Data.LOGO));
            Response.Write(string.Format("Name：{0}<br/>", sso.Data.Name));
            Response.Write(string.Format("簡稱：{0}<br/>", sso.Data.ShortName));
            Response.Write(string.Format("電話：{0}<br/>", sso.Data.TEL));
            Response.Write(string.Format("電話2：{0}<br/>", sso.Data.TEL1));
            Response.Write(string.Format("電話3：{0}<br/>", sso.Data.TEL2));
            Response.Write(string.Format("郵遞區號：{0}<br/>", sso.Data.ZipCode));
            Response.Write(string.Format("生效日期：{0}<br/>", sso.Data.StartDate));
            Response.Write(string.Format("有效日期：{0}<br/>", sso.Data.EndDate));
            Response.Write(string.Format("帳號：{0}<br/>", sso.Data.StoreAccount));
            Response.Write(string.Format("店家代號：{0}<br/>", sso.Data.StoreID));
            Response.Write(string.Format("申請人：{0}<br/>", sso.Data.Applicant));
            Response.Write(string.Format("合約編號：{0}<br/>", sso.Data.RegisterSeqNo));
            Response.Write(string.Format("{0}<br/>", new string('-', 50)));            
            // GetLicences is called on each ShowData call, after all the data fields have been
            // written.
            Response.Write(string.Format("授權連線數：{0}<br/>", sso.GetLicences()));
            // The placeholders are out of order: {1} puts SystemID into the label text, and {0}
            // prints the IsAdmin flag after it.
            Response.Write(string.Format("是否為 {1} 後台管理者：{0}<br/>", sso.IsAdmin, sso.SystemID));

            Response.Write("<br/><br/><br/>");
        }

        /// <summary>
        /// Logs out whichever member the parameterless constructor finds for this request,
        /// regardless of the sys or uid shown on the page.
        /// </summary>
        protected void Button1_Click(object sender, EventArgs e)
        {
            DorviRix.ssoMember MyClass = new DorviRix.ssoMember();
            MyClass.Logout();
        }
    }
}
