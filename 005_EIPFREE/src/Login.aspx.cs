/*
 * Serves the login page: Page_Load checks license activation, reads the company code and the
 * browser's first preferred language, binds the language dropdown from XML data and sets localized
 * error texts. Static page methods with session access check the captcha against Session["code"].
 * They then authenticate through LoginUser, either with a store's own connection string found by
 * getConnectString or with the default one. LoginRedirect and getDefaultCulture read the static
 * dCulture, which Page_Load writes and which every request in the application shares.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web.Configuration;
using System.Web.Services;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;


namespace EIPFREE
{
    public partial class Login : System.Web.UI.Page
    {
        /// <summary>
        /// These fields are static, so one value is shared by all requests and users. The web
        /// methods run without a page instance and read back whatever the latest Page_Load stored.
        /// </summary>
        public static string dCulture = "";
        public static string _CompanyCode = "";
        public static string _ConnectString = "";
        public static string strQueryString = "?";
        public static string toUrl = "";
        /// <summary>
        /// These are defaults only, because Page_Load overwrites all four messages on every request
        /// according to dCulture.
        /// </summary>
        public string errorVerifyCode = "请输入验证码！";
        public string errorEmptyUser = "使用者不能為空!";
        public string errorSelectLg = "請選擇語言!";
        public string errorPassward = "使用者或密碼錯誤!";
        protected void Page_Load(object sender, EventArgs e)
        {
            // The license check comes first. Response.Redirect with its default arguments ends the
            // request, so nothing below runs on an unactivated install.
            bool _licenseactivate = new Belneren.Web.BelnerenLicense.iLicenseReader().isActivate;
            if (!_licenseactivate) Response.Redirect("~/gen/Activate.aspx");
            _CompanyCode = Request["apid"];            
            // Only the first Accept-Language entry is used, lowercased, for example "zh-tw".
            dCulture = Request.UserLanguages[0].ToLower();
            DataView dvlg = iXmlProvider.GetDataView("aplanguageh", "");
            LanguageType.DataSource = dvlg;
            LanguageType.DataBind();
            try
            {
                // Assigning a SelectedValue that is not in the list throws, so the empty catch
                // keeps the dropdown's default selection when the browser language isn't offered.
                LanguageType.SelectedValue = dCulture;
            }
            catch { }
            // The view is disposed only after DataBind has copied its rows into the dropdown
            // items.
            dvlg.Dispose();
            // Only the exact codes "zh-cn" and "zh-tw" get Chinese text. Any other code, such as
            // "zh-hk" or "zh", falls through to English.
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
        }
        /// <summary>
        /// Looks up a store's connection string in the stores table of the default database and
        /// returns "" when no row matches. A null id is treated as empty and apostrophes are
        /// doubled to stay inside the SQL literal.
        /// </summary>
        public static string getConnectString(string _StoreID)
        {
            string ConnectString = "";
            try
            {
                ConnectString = LoginUser.DefaultConnectString;
            }
            catch
            {
                throw new Exception("Database connection failed!");
            }
            string sqlcmd = "select coalesce(connectstring,'') from stores where storeid='" + (_StoreID ?? "").Replace("'", "''") + "' ";
            BaseDataProvider dbc = DbSelector.GetDbClass(ConnectString);
            IDataReader dr = dbc.GetDataReader(sqlcmd);
            string storeConnectString = "";
            // Only the first column of the first row is read, and coalesce turns a NULL value into
            // "".
            if (dr.Read())
                storeConnectString = dr[0].ToString();
            dr.Close();
            dbc.Disconnect();
            dbc.Dispose();
            return storeConnectString;
        }
        /// <summary>
        /// EnableSession is needed because the method reads Session["code"].
        /// </summary>
        [WebMethod(EnableSession = true)]
        public static bool LoginInSystem(string Userid, string userpwd,string LicenseKey,string LgType, string VerifyCode, string _StoreId)
        {
            string errmsg = "";
            string _ConnectString;
            // An empty VerifyCode skips the captcha check. A non-empty one is compared without
            // regard to case, so "aB3x" matches a stored "AB3X".
            if (VerifyCode != "")
            {
                if (VerifyCode.ToLower() != HttpContext.Current.Session["code"].ToString().ToLower())
                {
                    if (LgType.ToLower() == "zh-cn")
                    {
                        errmsg = "错误的验证码，请重新输入";
                    }
                    else if (LgType.ToLower() == "zh-tw")
                    {
                        errmsg = "錯誤的驗證碼！請重新輸入";
                    }
                    else
                    {
                        errmsg = "Error verification code, please enter again";
                    }
                    throw new Exception(errmsg);
                }
            }           
            // When a store id is given, login runs against that store's connection string.
            // Otherwise the default-database overload is used. Both failures raise the message
            // from iMessage.
            if (!string.IsNullOrEmpty(_StoreId))
            {
                _ConnectString = getConnectString(_StoreId);
                if (LoginUser.Login(Userid, userpwd, LgType,_ConnectString,"_LicenseKey_20090508",_StoreId,false))  
                    return true;
                else
                    throw new Exception(iMessage.GetString("Default_LoginError"));
            }
            if (LoginUser.Login(Userid, userpwd, LgType, false)) 
                return true;
            else
                throw new Exception(iMessage.GetString("Default_LoginError"));
        }
        /// <summary>
        /// Follows the same captcha rule as LoginInSystem but passes true as the last Login
        /// argument and logs with code "D". The captcha error here is always in Traditional
        /// Chinese.
        /// </summary>
        [WebMethod(EnableSession = true)]
        public static bool SingleLoginInSystem(string Userid, string userpwd, string LicenseKey, string LgType, string VerifyCode, string _StoreId)
        {
            if (VerifyCode != "")
            {
                if (VerifyCode.ToLower() != HttpContext.Current.Session["code"].ToString().ToLower())
                {
                    throw new Exception("錯誤的驗證碼！請重新輸入");
                }
            }
            if (LoginUser.Login(Userid, userpwd, LgType, true))
            {
                EisShare.WriteLoginLog(Userid, "D", true, _ConnectString);
                return true;
            }
            else
            {
                throw new Exception(iMessage.GetString("Default_LoginError"));
            }
        }
        [WebMethod ]
        public static bool LoginRedirect(string Userid,string LgType, string _StoreId)
        {
            // The flag passed to LoginRedirect is true only when the setting is exactly "1".
            string _single = SystemSettings.GetSetting("singleuserlogin");
            // An empty store id sends "" instead of doing a lookup.
            string connectString = string.IsNullOrEmpty(_StoreId) ? "" : getConnectString(_StoreId);
            if (LoginUser.LoginRedirect(Userid, LgType, connectString, _StoreId,_single=="1"))
            {
                EisShare.WriteLoginLog(Userid, "B", true, connectString);
                return true;
            }
            else
            {
                string msg= "";
                // The language comes from the shared static dCulture, not from the LgType
                // argument.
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
        /// Returns a copy of the language table with an added "isdefault" column. The row whose key
        /// matches the user's stored LanguageType is set to "1", with the browser language as the
        /// fallback.
        /// </summary>
        [WebMethod]
        public static DataTable getDefaultCulture(string _Userid, string _StoreId)
        {
            string sql = "Select LanguageType from apuser where userid='" + (_Userid ?? "").Replace("'", "''") + "'";
            BaseDataProvider _dataProvider;
            try
            {
                _dataProvider = DbSelector.GetDbClass(getConnectString(_StoreId));
            }catch(Exception er)
            {
                throw new Exception("Database connection failed! \n" + er.Message);
            }
            DataTable dt = new DataTable();
            // Copying puts the new column on a separate table rather than on the one the provider
            // returned.
            dt= iXmlProvider.GetDataTable("aplanguageh").Copy();
            DataColumn dc = new DataColumn("isdefault", typeof(string));
            dc.AllowDBNull = false;
            dc.DefaultValue = "0";
            dt.Columns.Add(dc);
            // If the user's value is DBNull, or the query throws and the empty catch swallows it,
            // the browser language stays the default.
            string _default = dCulture;
            try
            {
                object st = _dataProvider.ExecuteScalar(sql);
                if (!(st is DBNull))
                {                   
                    _default  = (string)st;                    
                }
                _dataProvider.Disconnect();
                _dataProvider.Dispose();
            }
            catch
            {}
            // Rows.Find searches the table's primary key. When nothing matches, every row keeps
            // "0".
            DataRow dr = dt.Rows.Find(_default);
            if(dr!=null)
                dr["isdefault"] = "1";
            return dt;
            
        }
        public static bool isTimeout(string storeid,string userid)
        {
            return false;
        }
    }
}
