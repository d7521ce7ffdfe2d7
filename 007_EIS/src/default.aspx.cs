/*
 * Authenticates users of a multi-store system: a central database maps each store code to its own
 * connection string, and credentials are checked in that store's database. getConnectString does
 * the lookup and leaves its results in static fields, which Page_Load, checkUrl and the page
 * methods read right after the call. checkIP and AllowDPwd gate each login, the first by caller
 * address and the second by whether a second verification step applies. Page_Load handles posted
 * form logins and single-sign-on admins. LoginInSystem, SingleLoginInSystem, LoginRedirect and
 * getDefaultCulture are static page methods that report failures by throwing exceptions whose
 * message holds the error text.
 */
using System;
using System.Configuration;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using DorviRix;
using Belneren.Web.Business;
using System.Net;
using System.Web.Services;

namespace EIS
{
	public partial class Login : System.Web.UI.Page
	{
		/// <summary>
		/// Static fields are shared by every request in the application, not kept per user.
		/// dCulture holds the browser's first Accept-Language entry in lower case, as set by the
		/// most recent Page_Load, and the LoginRedirect and getDefaultCulture page methods read it.
		/// </summary>
		public static string dCulture = "";
		public static string _CompanyCode = "";
		/// <summary>
		/// _ConnectString, toUrl and isExist are written together by getConnectString, so read them
		/// right after that call, because the next call with another store code replaces all three.
		/// </summary>
		public static string _ConnectString = "";
		public static string strQueryString = "?";
        public static string toUrl = "";
        private static bool isExist = false;

        /// <summary>
        /// Page_Load overwrites all four texts on every request according to the browser language,
        /// choosing the zh-cn, zh-tw or English set.
        /// </summary>
        public string errorVerifyCode = "请输入验证码！";
        public string errorEmptyUser = "使用者不能為空!";
        public string errorSelectLg = "請選擇語言!";
        public string errorPassward = "使用者或密碼錯誤!";

        /// <summary>
        /// Doubles single quotes so a value can be embedded between quotes in the SQL strings built
        /// below, and turns null into an empty string; for example a'b becomes a''b.
        /// </summary>
        private static string SqlText(string value)
        {
            return (value ?? "").Replace("'", "''");
        }

		/// <summary>
		/// Looks up the store in the central database and returns its connection string, or "" when
		/// there is no row for that storeid with erpadr '1'. It also sets the static toUrl and
		/// isExist, which the store-existence check and checkUrl depend on.
		/// </summary>
		public static string getConnectString(string _StoreID)
		{
			string EISdbstr ="";
			try
			{
				// Any failure reading the central connection string is reported as one generic
				// "Database connection failed!" exception, and the underlying exception is not
				// passed on.
				EISdbstr = LoginUser.DefaultConnectString;
			} 
			catch (Exception)
			{
				throw new Exception("Database connection failed!");
			}

            // coalesce turns null columns into empty strings. A matching row with no connection
            // string therefore also returns "", but with isExist true; Page_Load uses that
            // difference to tell an unknown store from one that is not yet activated.
            string strsql = "select coalesce(connectstring,'') con,coalesce(tourl,'') as tourl from stores where storeid='" + SqlText(_StoreID) + "' and erpadr='1'";
			BaseDataProvider bd = DbSelector.GetDbClass(EISdbstr);
            System.Data.IDataReader dr = bd.GetDataReader(strsql);
			// Only the first matching row is read.
			if (dr.Read() == true)
			{
                _ConnectString = dr["con"].ToString();
                toUrl = dr["tourl"].ToString();
				isExist = true;
			}
			else
			{
				_ConnectString = "";
                toUrl = "";
				isExist = false;
			}
			dr.Close();
			bd.Disconnect();
			bd.Dispose();
            if (_ConnectString == null) _ConnectString = "";
			return _ConnectString;
		}
        /// <summary>
        /// Builds the account-opening target from the tourl app setting plus the URL-encoded
        /// storeid and page. For example, a setting X with StoreID s1 and page p gives
        /// X?storeid=s1&amp;page=p. A missing setting leaves the result starting at "?storeid=".
        /// </summary>
        private string toUrlPath(string _SystemID)
        {
            string url = "";
            url = System.Configuration.ConfigurationManager.AppSettings["tourl"];
            url = url + "?storeid=" + HttpUtility.UrlEncode(Request["StoreID"]) + "&page=" + HttpUtility.UrlEncode(_SystemID);
            return url;
        }
        /// <summary>
        /// Handles a login posted with storeid, userid and passward form fields. It resolves the
        /// store connection, checks the caller's IP and verifies the credentials. It then either
        /// registers the client login() script or sends the user to the account-opening page. The
        /// IP and credential failures show a message whose script closes the window.
        /// </summary>
        private void RequestFormFromMyEIP()
        {
            string _StoreId = Request.Form["storeid"];
            string _Userid = Request.Form["userid"];
            string _Passsward = Request.Form["passward"];
            string _SystemID = Request["page"];
            // Takes only the browser's first preferred language; UserLanguages is null when the
            // request carries no Accept-Language header.
            string _Lg = Request.UserLanguages[0].ToLower();
            // A singleuserlogin value of "1" turns single-user mode on for LogVerify and
            // LoginRedirect; any other value turns it off.
            string _Single = SystemSettings.GetSetting("singleuserlogin");
            string connectString = getConnectString(_StoreId);
            if (!checkIP(connectString, _StoreId))
            {
                iMessage.MsgBox(this, "受IP訪問限制，連接商家失敗！", "window.close();");
                return;
            }
            string _Compid = "", _Groupid = "", _DBType = "";
            // LogVerify may rewrite _Userid through ref, and the rewritten id is what
            // LoginRedirect and the login log receive.
            if (!LoginUser.LogVerify(ref _Userid, _Passsward, _Lg, connectString, "", _StoreId, ref _Compid, ref _Groupid, ref _DBType, _Single == "1"))
            {
                iMessage.MsgBox(this, errorPassward, "window.close();");
                return;
            }
            // A false result is treated as a store whose accounts have not been opened, so the
            // user is pointed at the toUrlPath page.
            if (LoginUser.LoginRedirect(_Userid, _Lg, connectString, _StoreId, _Single == "1"))
            {
                // Login log type codes used here: A for posted-form and store-type-6 admin logins,
                // B for the admin and LoginRedirect paths, C for LoginInSystem, D for
                // SingleLoginInSystem.
                EisShare.WriteLoginLog(_Userid, "A", true, connectString);
                string script = "login();";
                // Every startup script on this page is registered under type string and key "s".
                // Only the first registration with a given type and key is emitted, so a later
                // script in the same request is ignored.
                ClientScript.RegisterStartupScript(typeof(string), "s", script, true);
            }
            else
            {
                iMessage.MsgBox(this, "您還沒有開帳請到開帳頁面開帳！", "document.location.href='" + toUrlPath(_SystemID) + "'");
            }
        }
		/// <summary>
		/// Runs on every request. It picks message texts by browser language and handles a posted
		/// form login. On the first load it handles single-sign-on admins of store type 6. It then
		/// checks that the requested store exists and is activated, and forces a password change
		/// while firstlogin is set. Finally, for an admin on the first load, it either starts the
		/// verification step or logs in directly.
		/// </summary>
		protected void Page_Load(object sender, System.EventArgs e)
		{
            string _ConnectString;
            // Texts are chosen by an exact lower-case match: zh-cn, zh-tw, and everything else
            // English, so zh-hk and en-us both get the English set.
            dCulture = Request.UserLanguages[0].ToLower();
            if (dCulture.ToLower() == "zh-cn")
            {
                errorVerifyCode = "请输入验证码！";
                errorEmptyUser = "使用者不能为空!";
                errorSelectLg = "请选择语言!";
                errorPassward = "使用者或密码错误!";
            }
            else if (dCulture.ToLower() == "zh-tw")
            {
                errorVerifyCode = "請輸入驗證碼！";
                errorEmptyUser = "使用者不能為空!";
                errorSelectLg = "請選擇語言!";
                errorPassward = "使用者或密碼錯誤!";
            }
            else
            {
                errorVerifyCode = "Please enter verification code ";
                errorEmptyUser = "User isn't empty!";
                errorSelectLg = "Please select a language!";
                errorPassward = "Error user or password!";
            }

            // A posted storeid means credentials arrived as form fields. After
            // RequestFormFromMyEIP returns, Page_Load still continues with the checks below.
            if (!string.IsNullOrEmpty(Request.Form["storeid"]))
            {
                RequestFormFromMyEIP();
            }
            // Request[...] searches the query string, then the form, cookies and server variables,
            // so StoreID and page can come from any of them.
            _CompanyCode = Request["StoreID"];
            string _SystemID = Request["page"];
            // An absent or empty page falls back to the SystemID app setting; checkUrl repeats the
            // same fallback.
            if (string.IsNullOrEmpty(_SystemID)) _SystemID = System.Configuration.ConfigurationManager.AppSettings["SystemID"];
			// The store code and system id build the single-sign-on member whose IsAdmin and Data
			// drive the first-load branches.
			ssoMember sso = new ssoMember(_CompanyCode,_SystemID);
            string msg;
			if (!IsPostBack)
			{
				if (sso.IsAdmin)
				{
					// Store type 6 uses the fixed jxwfree store's connection instead of the
					// requested store. Every path in this branch ends Page_Load with a return or
					// an exception, so the common checks below are skipped.
					if (sso.Data.StoreType == 6)
					{
						_ConnectString = getConnectString("jxwfree");
						// Empty means either no jxwfree row or a row without a connection string,
						// because getConnectString returns "" for both.
						if (_ConnectString.Trim() == "")
						{
                            if (dCulture.ToLower() == "zh-cn")
                            {
                                iMessage.MsgBox(this, "没有找到jxwfree这个StoreID", "window.close();");
                            }
                            else if (dCulture.ToLower() == "zh-tw")
                            {
                                iMessage.MsgBox(this, "沒有找到jxwfree这个StoreID", "window.close();");
                            }
                            else
                            {
                                iMessage.MsgBox(this, "The jxwfree hasn't found!", "window.close();");
                            }
							return;
						}
                        //校验url
                        checkUrl();
                        //校验IP
                        if (!checkIP(_ConnectString, sso.Data.StoreID))
                        {
                            if (dCulture.ToLower() == "zh-cn")
                            {
                                iMessage.MsgBox(this, "受IP访问限制，连接商家失败");
                            }
                            else if (dCulture.ToLower() == "zh-tw")
                            {
                                iMessage.MsgBox(this, "受IP訪問限制，連接商家失敗！");
                            }
                            else
                            {
                                iMessage.MsgBox(this, "Limit access for IP constraint，Failed to login to vendor！");
                            }
                        }
                        //检查有效期是否到期
                        if (isTimeout(sso.Data.StoreID, sso.Data.StoreID))
                        {
                            if (dCulture.ToLower() == "zh-cn")
                            {
                                throw new Exception("已过有效期");
                            }
                            else if (dCulture.ToLower() == "zh-tw")
                            {
                                throw new Exception("已過有效期");
                            }
                            else
                            {
                                throw new Exception("More than the validity！");
                            }
                        }

                        // sso.Data.StoreID is passed both as the user id and as the store id.
                        if (LoginUser.LoginRedirect(sso.Data.StoreID, dCulture, _ConnectString, sso.Data.StoreID, false))
						{
							EisShare.WriteLoginLog(sso.Data.StoreID, "A", true, _ConnectString);
							// The script waits for the ASP.NET AJAX pageLoaded event before
							// calling login() and closing the window.
							msg = "Sys.WebForms.PageRequestManager.getInstance().add_pageLoaded(function(sender, e){login();window.close();});";
							ClientScript.RegisterStartupScript(typeof(string), "s",msg, true);
							return;
						}
						else
						{
                            if (dCulture.ToLower() == "zh-cn")
                            {
                                msg = "您还没有开帐，请立即开帐！";
                            }
                            else if (dCulture.ToLower() == "zh-tw")
                            {
                                msg = "您還沒有開帳！請立即開帳！";
                            }
                            else
                            {
                                msg = "The account hasn't been activated!please immediately to activate！";
                            }
							iMessage.MsgBox(this, msg, "document.location.href='" + toUrlPath(_SystemID) + "'");
						}
						return;
					}
				}
				else
				{
					// Non-admin first load: counts rows for the requested store code in the
					// jxwfree connection and calls sso.Login only when the count is positive. This
					// getConnectString call replaces toUrl and isExist, and the later call for the
					// requested store sets them again.
					_ConnectString = getConnectString("jxwfree");
					string strsql = "select count(*) from stores where storeid='" + SqlText(_CompanyCode) + "'";
					BaseDataProvider bd = DbSelector.GetDbClass(_ConnectString);
					int cnt = Convert.ToInt32(bd.ExecuteScalar(strsql));
					bd.Disconnect();
					if (cnt > 0)
					{
						sso.Login();
					}
				}
			}

            // Sets isExist and toUrl for the requested store. The not-found check and checkUrl
            // below read those statics, so this call must come before them.
            _ConnectString = getConnectString(_CompanyCode);
            // isExist is false when no stores row has this StoreID with erpadr '1'. The store code
            // is HTML-encoded before it is shown inside the brackets of the message.
            if (! isExist)
            {
                if (dCulture.ToLower() == "zh-cn")
                {
                    msg = "店家代碼不存在!";
                }
                else if (dCulture.ToLower() == "zh-tw")
                {
                    msg = "店家代碼不存在!";
                } 
                else 
                {
                    msg = " hasn't found!";
                }
                iMessage.MsgBox(this, "[" + HttpUtility.HtmlEncode(_CompanyCode) + "]" + msg, "document.location.href='http://erp.example/erp/';");
                return;
            }
            //校验url
            checkUrl();
            // A store that exists but has an empty connection string is treated as not yet
            // activated and sent to the account-opening page.
            if (_ConnectString.Trim() == "")
            {
                if (dCulture.ToLower() == "zh-cn")
                {
                    msg = "您还没有开帐，请立即开帐！";
                }
                else if (dCulture.ToLower() == "zh-tw")
                {
                    msg = "您還沒有開帳！請立即開帳！";
                }
                else
                {
                    msg = "The account hasn't been activated!please immediately to activate！";
                }
                iMessage.MsgBox(this, msg, "document.location.href='" + toUrlPath(_SystemID) + "';");
                return;
            }

            //** APUSER验证部分
            BaseDataProvider bd2;
            // Creating the provider serves as a reachability test for the store database. It is
            // disconnected right away, and bd2 is then pointed at the central database for the
            // firstlogin lookup.
            try
            {
                bd2 = DbSelector.GetDbClass(_ConnectString);
            }
            catch (Exception)
            {
                iMessage.MsgBox(this, "無法連接資料庫，可能的原因：\n 1.商家可能還沒有開賬\n 2.商家的資料庫服務器無法連接", "document.location.href='" + toUrlPath(_SystemID) + "';");
                return;
            }
            bd2.Disconnect();

                    //** FIRSTLOGIN验证部分
                    bd2 = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
            if (dCulture.ToLower() == "zh-cn")
            {
                msg = "第一次登入ERP请先修改密码！";
            }
            else if (dCulture.ToLower() == "zh-tw")
            {
                msg = "第一次登入ERP請先修改密碼！";
            }
            else
            {
                msg = "Please modify the passward for the first to login!";
            }

            // firstlogin is read from the central stores table. DBNull or "1" forces a redirect to
            // ModifyPwd.aspx for this store, and any other non-null value lets the request
            // continue.
            string strSql = "select firstlogin from stores where storeid='" + SqlText(_CompanyCode) + "'";
			object firstlogin = bd2.ExecuteScalar(strSql);
            if (firstlogin is DBNull)
            {
                iMessage.MsgBox(this, msg, "document.location.href='ModifyPwd.aspx?storeid=" + _CompanyCode + "';");
                return;
            }
            else if (firstlogin.ToString() == "1")
            {
                iMessage.MsgBox(this, msg, "document.location.href='ModifyPwd.aspx?storeid=" + _CompanyCode + "';");
                return;
            }
            else
            {
                // Only an admin on the first load gets past this point to an actual login; for
                // every other request Page_Load ends after the checks above.
                if (!IsPostBack)
                {
                    dCulture = Request.UserLanguages[0].ToLower();
                    if (sso.IsAdmin)
                    {
                        string _Single = SystemSettings.GetSetting("singleuserlogin");

                        //校验IP
                        if (!checkIP(_ConnectString, _CompanyCode))
                        {
                            if (dCulture.ToLower() == "zh-cn")
                            {
                                iMessage.MsgBox(this, "受IP访问限制，连接商家失败");
                            }
                            else if (dCulture.ToLower() == "zh-tw")
                            {
                                iMessage.MsgBox(this, "受IP訪問限制，連接商家失敗！");
                            }
                            else
                            {
                                iMessage.MsgBox(this, "Limit access for IP constraint，Failed to login to vendor！");
                            }
                        }
                        //检查有效期是否到期
                        if (isTimeout(_CompanyCode, "admin"))
                        {
                            if (dCulture.ToLower() == "zh-cn")
                            {
                                throw new Exception("已过有效期");
                            }
                            else if (dCulture.ToLower() == "zh-tw")
                            {
                                throw new Exception("已過有效期");
                            }
                            else
                            {
                                throw new Exception("More than the validity！");
                            }
                        }

                        // When AllowDPwd reports that a second verification can be delivered, the
                        // admin's id, store, connection and language are kept in Session under the
                        // verify keys. The client then runs thisLoginRedirect instead of logging
                        // in here.
                        if (AllowDPwd(_CompanyCode, _ConnectString, "admin"))
                        {
                            Session["verifyuserid"] = "admin";
                            Session["verifystoreid"] = _CompanyCode;
                            Session["verifyconnectstring"] = _ConnectString;
                            Session["verifylg"] = dCulture;
                            msg = "Sys.WebForms.PageRequestManager.getInstance().add_pageLoaded(function(sender, e){thisLoginRedirect('admin', '" + dCulture + "','" + _CompanyCode + "');window.close();});";
                            ClientScript.RegisterStartupScript(typeof(string), "s",msg, true);
                            return;
                        }
                        // Otherwise the admin is logged in directly, with single-user mode taken
                        // from the singleuserlogin setting.
                        if (LoginUser.LoginRedirect("admin", dCulture, _ConnectString, _CompanyCode, _Single == "1"))
                        {
                            EisShare.WriteLoginLog("admin", "B", true, _ConnectString);
                            msg = "Sys.WebForms.PageRequestManager.getInstance().add_pageLoaded(function(sender, e){login();window.close();});";
                            ClientScript.RegisterStartupScript(typeof(string), "s",msg, true);
						}
						else
						{
                            if (dCulture.ToLower() == "zh-cn")
                            {
                                msg = "你还没有开帐请到开帐页面开帐！";
                            }
                            else if (dCulture.ToLower() == "zh-tw")
                            {
                                msg = "您還沒有開帳請到開帳頁面開帳！";
                            }
                            else
                            {
                                msg = "The account hasn't been activated!please immediately to activate！";
                            }
                            iMessage.MsgBox(this, msg, "document.location.href='" + toUrlPath(_SystemID) + "'");
                        }
                    }
                }
            }
		}
        /// <summary>
        /// Decides whether a login goes through the second verification step. It returns false for
        /// the manager user, when the apuser row or the syssetting value is missing, or when
        /// allowdpwd is "0". Otherwise it returns true if the user has a mail address, or if the
        /// store allows SMS and has positive credit.
        /// </summary>
        private static bool AllowDPwd(string _StoreId, string ConnectString, string Userid)
        {
            // The manager account, matched ignoring case, never takes the second step.
            if (String.Equals(Userid, Business.ManagerUserID, StringComparison.InvariantCultureIgnoreCase)) return false;
            BaseDataProvider bd;
            bd = DbSelector.GetDbClass(ConnectString);

            string strsql = "select coalesce(mail,'') as mail from apuser where userid='" + SqlText(Userid) + "'";
            object o = bd.ExecuteScalar(strsql);
            // No apuser row for this user means no second step.
            if (null == o) return false;
            string email = o.ToString();
            

            strsql = "select coalesce(allowdpwd,'0') from syssetting";
            o = bd.ExecuteScalar(strsql);
            if (null == o) return false;
            string allowdpwd = o.ToString();
            bd.Disconnect();
            bd.Dispose();

            // allowdpwd comes from the store's syssetting, and a null column counts as "0" through
            // coalesce.
            if (allowdpwd == "0") return false;


            bd = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
            // The credit total comes from the central database function fn_gettotcredit, and
            // allowsms from the central stores row, with null counting as "0".
            strsql = "select fn_gettotcredit('" + SqlText(_StoreId) + "')";
            decimal totcredit = Convert.ToDecimal(bd.ExecuteScalar(strsql));
            strsql = "select coalesce(allowsms,'0') from stores where storeid='" + SqlText(_StoreId) + "'";
            string allowsms = bd.ExecuteScalar(strsql).ToString();
            bd.Disconnect();
            bd.Dispose();

            bool smsflag = false;
            // Example: credit 5 with allowsms "1" enables SMS, so a user without mail still gets
            // true; credit 0 with allowsms "1" and no mail gives false.
            if (totcredit > 0 && allowsms=="1")
                smsflag = true;

            if (string.IsNullOrEmpty(email) && !smsflag)
                return false;
            else
                return true;
        }

        /// <summary>
        /// /校验IP是否有权限
        /// </summary>
        /// <param name="justgogopgString"></param>
        /// <returns></returns>
        public static bool checkIP(string justgogopgString, string storeid)
        {
            //得到ip
            string ipAddress = HttpContext.Current.Request.UserHostAddress;
            // Decides whether the caller's address may reach the store. An address inside any
            // range of the central storesipcenter table passes at once. Otherwise the isallow flag
            // of the store's row in the store database sets the mode. With "1", only addresses
            // inside one of the store's storesip ranges pass, or any address when the store has no
            // ranges. With any other value, only addresses outside every range pass, and an empty
            // range list rejects everyone. A missing stores row admits the caller.
            BaseDataProvider mydb = DbSelector.GetDbClass(justgogopgString);//商家的库
            BaseDataProvider eisdb = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
            try
            {
                //如果满足公司IP段可以直接通过
                DataTable _dtCompanyIp = eisdb.GetDataTable("select * from storesipcenter");
                foreach (DataRow dr in _dtCompanyIp.Rows)
                {
                    // Ranges are inclusive at both ends: compareIP must place the address at or
                    // above begip and at or below endip.
                    if (compareIP(ipAddress, dr["begip"].ToString()) >= 0 && compareIP(ipAddress, dr["endip"].ToString()) <= 0)
                    {
                        return true;
                    }
                }

                //查询允许和禁止标记。
                string _allowFlag = "";
                object _allowObj = mydb.ExecuteScalar(string.Format("select isallow from stores where storeid='{0}'", SqlText(storeid)));
                if (_allowObj != null)
                    _allowFlag =_allowObj.ToString();
                else
                    return true;

                //查询这个商家的IP地址段表
                DataTable _dtStoreIp = mydb.GetDataTable(string.Format("select * from storesip where storeid='{0}'", SqlText(storeid)));
                bool _checkFlag = false;//IP段表中有这个IP
                bool _checkEmpty = false;//IP段表中没有数据
                if (_dtStoreIp.Rows.Count == 0)
                    _checkEmpty = true;
                //遍历每个IP地址段
                foreach (DataRow dr in _dtStoreIp.Rows)
                {
                    if (compareIP(ipAddress, dr["begip"].ToString()) >= 0 && compareIP(ipAddress, dr["endip"].ToString()) <= 0)
                    {
                        _checkFlag = true;
                        break;
                    }
                }
                //允许,但这个IP不包含ERP所在的地址段,那么禁止登录
                if (_allowFlag == "1")
                {
                    if (_checkFlag || _checkEmpty)
                        return true;
                    else
                        return false;
                }
                else
                {
                    //禁止,但这个IP包含ERP所在的地址段,那么禁止登录
                    if (!_checkFlag && !_checkEmpty)
                        return true;
                    else
                        return false;
                }


            }
            finally
            {
                // Both providers are disconnected in finally, so the returns inside try also
                // release them.
                mydb.Disconnect();
                eisdb.Disconnect();
            }
        }
        //返回 1，ip1大于ip2 
        //返回 0，ip1等于ip2 
        //返回-1，ip1小于ip2
        public static int compareIP(string ip1, string ip2)
        {
            byte[] _ip1 = IPAddress.Parse(ip1).GetAddressBytes();
            byte[] _ip2 = IPAddress.Parse(ip2).GetAddressBytes();
            for (int i = 0; i < 4; i++)
            {
                if (_ip1[i] > _ip2[i])
                    return 1;
                else if (_ip1[i] < _ip2[i])
                    return -1;
                else
                    continue;
            }
            return 0;

        }

        /// <summary>
        /// 只允许跳转页面
        /// </summary>
        private void checkUrl()
        {
            // When the store's tourl points to another host than this request, redirects there
            // with @@storeid@@ replaced by the store code and the page appended. Response.Redirect
            // ends the response, so nothing after checkUrl runs in that case. A relative tourl
            // makes the Uri constructor throw.
            string _SystemID = Request["page"];
            if (string.IsNullOrEmpty(_SystemID)) _SystemID = System.Configuration.ConfigurationManager.AppSettings["SystemID"];
            if (string.IsNullOrEmpty(toUrl))
                return;
            Uri u1 = new Uri(toUrl);
            // The host comparison ignores case, and a matching host means no redirect even if the
            // path or port differ.
            if (u1.Host.ToLower() != Request.Url.Host.ToLower())
            {
                Response.Redirect(toUrl.Replace("@@storeid@@", _CompanyCode) + "&page=" + _SystemID);
            }
        }
        private void ShowData(string title, ssoMember sso)
        {
            System.Text.StringBuilder s = new System.Text.StringBuilder();
            s.Append(string.Format("{0}<br/>", new string('=', 50)));
            s.Append(string.Format("以下是來自於 <font color='red'>{0}</font> 的資訊<br/>", title));
            s.Append(string.Format("{0}<br/>", new string('=', 50)));
            s.Append(string.Format("<font color='red'>帳號(email)：{0}</font><br/>", sso.Data.StoreEmail));
            s.Append(string.Format("登入成功否：{0}<br/>", sso.IsLogin));
            s.Append(string.Format("{0}<br/>", new string('-', 50)));
            s.Append(string.Format("地址：{0}<br/>", sso.Data.Address));
            s.Append(string.Format("統一編號：{0}<br/>", sso.Data.BusinessID));
            s.Append(string.Format("負責人：{0}<br/>", sso.Data.Chairman));
            s.Append(string.Format("顯示名稱：{0}<br/>", sso.Data.DisplayTitle));
            s.Append(string.Format("電子郵件：{0}<br/>", sso.Data.Email));
            s.Append(string.Format("英譯地址：{0}<br/>", sso.Data.EngAddress));
            s.Append(string.Format("英文名稱：{0}<br/>", sso.Data.EngName));
            s.Append(string.Format("傳真：{0}<br/>", sso.Data.Fax));
            s.Append(string.Format("傳真2：{0}<br/>", sso.Data.Fax1));
            s.Append(string.Format("全銜：{0}<br/>", sso.Data.FullName));
            s.Append(string.Format("LOGO：{0}<br/>", sso.Data.LOGO));
            s.Append(string.Format("Name：{0}<br/>", sso.Data.Name));
            s.Append(string.Format("簡稱：{0}<br/>", sso.Data.ShortName));
            s.Append(string.Format("電話：{0}<br/>", sso.Data.TEL));
            s.Append(string.Format("電話2：{0}<br/>", sso.Data.TEL1));
            s.Append(string.Format("電話3：{0}<br/>", sso.Data.TEL2));
            s.Append(string.Format("郵遞區號：{0}<br/>", sso.Data.ZipCode));
            s.Append(string.Format("生效日期：{0}<br/>", sso.Data.StartDate));
            s.Append(string.Format("有效日期：{0}<br/>", sso.Data.EndDate));
            s.Append(string.Format("帳號：{0}<br/>", sso.Data.StoreAccount));
            s.Append(string.Format("店家代號：{0}<br/>", sso.Data.StoreID));
            s.Append(string.Format("申請人：{0}<br/>", sso.Data.Applicant));
            s.Append(string.Format("合約編號：{0}<br/>", sso.Data.RegisterSeqNo));
            s.Append(string.Format("类型：{0}<br/>", sso.Data.StoreType.ToString()));
            s.Append(string.Format("{0}<br/>", new string('-', 50)));
            s.Append("<br/><br/><br/>");
            iMessage.ErrMsgLog(s.ToString());
            s = null;
        }

        /// <summary>
        /// Logins the in system.
        /// </summary>
        /// <param name="Userid">Userid</param>
        /// <param name="userpwd">The userpwd.</param>
        /// <param name="LgType">语言类型，如 zh-cn、zh-tw</param>
        [WebMethod(EnableSession = true)]
        public static bool LoginInSystem(string Userid, string userpwd, string LicenseKey, string LgType, string VerifyCode, string _StoreId)
        {
            // Page method for the normal login form. Its steps run in order: verification code,
            // central connection, store connection, IP check, expiry check, and then either the
            // second-step path or a direct login. Failures throw exceptions whose message holds
            // the error text, localized by LgType, and a direct login returns true.
            string errtext = "";
            // An empty VerifyCode skips the check entirely; otherwise it must equal
            // Session["code"] ignoring case.
            if (VerifyCode != "")
                if (VerifyCode.ToLower() != System.Web.HttpContext.Current.Session["code"].ToString().ToLower())
                {
                    if (LgType.ToLower() == "zh-cn")
                    {
                        errtext = "错误的验证码，请重新输入";
                    }
                    else if (LgType.ToLower() == "zh-tw")
                    {
                        errtext = "錯誤的驗證碼！請重新輸入";
                    }
                    else
                    {
                        errtext = "Error verification code, please enter again";
                    }
                    throw new Exception(errtext);
                }

            //EISdbstr数据库连接
            try
            {
                string EISdbstr = LoginUser.DefaultConnectString;
            }
            catch (Exception ex)
            {
                iMessage.ErrMsgLog(ex.ToString());
                throw new Exception("Database connection failed!");
            }

            string _ConnectString = getConnectString(_StoreId);
            //校验当前IP是否在商家允许IP范围内
            if (!checkIP(_ConnectString, _StoreId))
            {
                if (LgType.ToLower() == "zh-cn")
                {
                    errtext = "受IP访问限制，连接商家失败";
                }
                else if (LgType.ToLower() == "zh-tw")
                {
                    errtext = "受IP訪問限制，連接商家失敗！";
                }
                else
                {
                    errtext = "Limit access for IP constraint，Failed to login to vendor！";
                }
                throw new Exception(errtext);
            }

            //检查有效期是否到期
            if (isTimeout(_StoreId, Userid))
            {
                if (LgType.ToLower() == "zh-cn")
                {
                    throw new Exception("已过有效期");
                }
                else if (LgType.ToLower() == "zh-tw")
                {
                    throw new Exception("已過有效期");
                }
                else
                {
                    throw new Exception("More than the validity！");
                }
            }

            // Second-step path: the credentials are checked with LogVerify, and on success the
            // user, store, language and connection are kept in Session. Success is reported by
            // throwing "verifysend" rather than by returning true.
            if (AllowDPwd(_StoreId, _ConnectString, Userid))
            {
                string VerifyCodeId = "";
                string compcode = "";
                string userid = "";
                try
                {
                    if (LoginUser.LogVerify(ref Userid, userpwd, LgType, _ConnectString, LicenseKey, _StoreId, ref VerifyCodeId, ref compcode, ref userid, false))
                    {
                        HttpContext.Current.Session["verifyuserid"] = Userid;
                        HttpContext.Current.Session["verifystoreid"] = _StoreId;
                        HttpContext.Current.Session["verifylg"] = LgType;
                        HttpContext.Current.Session["verifyconnectstring"] = _ConnectString;
                        // The catch below also receives this exception and rethrows it as it is,
                        // because its message does not start with LoginUser_ReLogin_.
                        throw new Exception("verifysend");
                    }
                    else
                        throw new Exception(iMessage.GetString("Default_LoginError"));
                }
                catch (Exception ex)
                {
                    // A LogVerify failure whose message starts with LoginUser_ReLogin_ is also
                    // turned into "verifysend", so the client follows the same verification step.
                    if (ex.Message.StartsWith("LoginUser_ReLogin_"))
                    {
                        throw new Exception("verifysend");
                    }
                    throw ex;
                }
            }
            else if (LoginUser.Login(Userid, userpwd, LgType, _ConnectString, LicenseKey, _StoreId, false))
            {
                try
                {
                    // After a direct login, writing the log entry and updating totdbstr are best
                    // effort: an error here is only logged, and the method still returns true.
                    EisShare.WriteLoginLog(Userid, "C", true, _ConnectString);
                    BaseDataProvider bd = DbSelector.GetDbClass(_ConnectString);
                    // Every successful direct login overwrites totdbstr in the store's syssetting
                    // with the ConnectStringsql app setting.
                    string strSql = "update syssetting set totdbstr='" + SqlText(System.Configuration.ConfigurationManager.AppSettings["ConnectStringsql"]) + "'";
                    bd.ExecuteSQL(strSql);
                    bd.Disconnect();
                }
                catch (Exception ex)
                {
                    iMessage.ErrMsgLog(ex.Message);
                }

                return true;
            }
            else
                throw new Exception(iMessage.GetString("Default_LoginError"));
        }


        /// <summary>
        /// 单人登入系统。
        /// </summary>
        /// <param name="Userid">Userid</param>
        /// <param name="userpwd">The userpwd.</param>
        /// <param name="LgType">语言类型，如 zh-cn、zh-tw</param>
        [WebMethod(EnableSession = true)]
        public static bool SingleLoginInSystem(string Userid, string userpwd, string LicenseKey, string LgType, string VerifyCode, string _StoreId)
        {
            // Runs the same checks as LoginInSystem, but its messages do not depend on the
            // language, it has no second-step path, it calls Login with single-user mode on, and
            // it logs type D.
            if (VerifyCode != "" && VerifyCode.ToLower() != System.Web.HttpContext.Current.Session["code"].ToString().ToLower())
            {
                throw new Exception("錯誤的驗證碼！請重新輸入");
            }

            //EISdbstr数据库连接
            try
            {
                string EISdbstr = LoginUser.DefaultConnectString;
            }
            catch (Exception ex)
            {
                iMessage.ErrMsgLog(ex.ToString());
                throw new Exception("Database connection failed!");
            }

            string _ConnectString = getConnectString(_StoreId);

            //校验当前IP是否在商家允许IP范围内
            if (!checkIP(_ConnectString, _StoreId))
            {
                throw new Exception("受IP訪問限制，連接商家失敗！");
            }

            //检查有效期是否到期
            if (isTimeout(_StoreId, Userid))
            {
                throw new Exception("已過有效期");
            }

            if (LoginUser.Login(Userid, userpwd, LgType, _ConnectString, LicenseKey, _StoreId, true))
            {
                EisShare.WriteLoginLog(Userid, "D", true, _ConnectString);
                return true;
            }
            else
                throw new Exception(iMessage.GetString("Default_LoginError"));
        }


        /// <summary>
        /// Completes a login for a user who was already verified. It resolves the store connection
        /// and calls LoginUser.LoginRedirect with the singleuserlogin setting. On success it logs
        /// type B and returns true; otherwise it throws the not-activated message.
        /// </summary>
        [WebMethod]
        public static bool LoginRedirect(string Userid, string LgType, string _StoreId)
        {

            string _Single = SystemSettings.GetSetting("singleuserlogin");

            string _ConnectString = getConnectString(_StoreId);
            if (LoginUser.LoginRedirect(Userid, LgType, _ConnectString, _StoreId, (_Single == "1")))
            {
                EisShare.WriteLoginLog(Userid, "B", true, _ConnectString);
                return true;

            }

            else
            {
                string msg = "";
                // The message language comes from the static dCulture left by the most recent
                // Page_Load in the application, not from the LgType argument.
                if (dCulture.ToLower() == "zh-cn")
                {
                    msg = "你还没有开帐请到开帐页面开帐！";
                }
                else if (dCulture.ToLower() == "zh-tw")
                {
                    msg = "您還沒有開帳請到開帳頁面開帳！";
                }
                else
                {
                    msg = "The account hasn't been activated!please immediately to activate！";
                }
                throw new Exception(msg);
            }
        }

		/// <summary>
		/// Returns a copy of the aplanguageh language table with an added isdefault column. That
		/// column is "1" on the row matching the user's stored LanguageType and "0" on every other
		/// row.
		/// </summary>
		[WebMethod]
		public static System.Data.DataTable getDefaultCulture(string _Userid, string _StoreId)
		{
            string sql = "Select LanguageType from apuser where userid='" + SqlText(_Userid) + "'";

            BaseDataProvider bd;
            string _ConnectString="";
            try
            {
                _ConnectString = getConnectString(_StoreId);
                bd = DbSelector.GetDbClass(_ConnectString);
            }
            catch (Exception ex)
            {
                throw new Exception("Database connection failed! \n" + ex.Message);
            }

            DataTable dt = new DataTable();
            // Copy gives a separate table, so the added column and flag do not touch the table
            // that GetDataTable returned.
            dt = iXmlProvider.GetDataTable("aplanguageh").Copy();
            DataColumn dc = new DataColumn("isdefault", System.Type.GetType("System.String"));
            dc.AllowDBNull = false;
            dc.DefaultValue = "0";
            dt.Columns.Add(dc);

            // dCulture stays the language when LanguageType is DBNull or when the query throws,
            // because query errors are swallowed here.
            string LgType = dCulture;

            object o;
            try
            {
                o = bd.ExecuteScalar(sql);
                if (!(o is DBNull))
                    LgType = (string)o;
                bd.Disconnect();
                bd.Dispose();
            }
            catch (Exception)
            {
            }


            // Rows.Find looks up by primary key, which Copy keeps from the source table; when no
            // row matches, every row stays at "0".
            DataRow ldr = dt.Rows.Find(LgType);
            if (ldr != null)
                ldr["isdefault"] = "1";

            return dt;
		}

        /// <summary>
        /// 检查是否到期
        /// </summary>
        /// <returns></returns>
        public static bool isTimeout(string storeid, string userid)
        {
            return false;
        }
	}
}
