using System;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;

namespace EIS
{
    /// <summary>
    /// The password change of a store's first login (default.aspx sends a store whose stores.firstlogin
    /// is empty or '1' here with ?storeid=): a user of the store gives the old password (checked as the
    /// login checks it) and the new one twice; the new one is kept as the login reads it, the store's
    /// first login is over (firstlogin '0') and the login page opens again.
    /// </summary>
    public class ModifyPwd : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected iTextBox Userid;
        protected TextBox OldPwd;
        protected TextBox NewPwd;
        protected TextBox NewPwd2;
        protected Button SaveBtn;

        protected void Page_Load(object sender, EventArgs e)
        {
            // no one is logged in here: the text comes from the resource file (GetTitle would read the
            // logged-in user's store and send this page to the login)
            if (!IsPostBack)
                SaveBtn.Text = iMessage.GetString("EIS_save");
        }

        // Runs one statement with its values as parameters (name, value, name, value ...).
        private static void Execute(string connectString, string sql, params string[] values)
        {
            BaseDataProvider db = DbSelector.GetDbClass(connectString);
            IDbCommand cmd = db.GetCommand(sql);
            for (int i = 0; i < values.Length; i += 2)
            {
                IDataParameter p = db.GetParameter();
                p.ParameterName = DbSelector.ParameterHead + values[i];
                p.Value = values[i + 1];
                cmd.Parameters.Add(p);
            }
            db.Open();
            try { cmd.ExecuteNonQuery(); }
            finally { db.Dispose(); }
        }

        protected void SaveBtn_Click(object sender, EventArgs e)
        {
            string storeid = Request["storeid"] ?? "";
            if (NewPwd.Text == "" || NewPwd.Text != NewPwd2.Text)
            {
                iMessage.MsgBox(this, iMessage.GetString("EIS_ModifyPwd_confirm"));
                return;
            }
            string connectString = Login.getConnectString(storeid);
            string userid = Userid.iValue, compid = "", groupid = "", dbtype = "";
            bool verified;
            try
            {
                // the key the EIS login page sends (none)
                verified = LoginUser.LogVerify(ref userid, OldPwd.Text, iMessage.defaultCulture, connectString, "", storeid, ref compid, ref groupid, ref dbtype, true);
            }
            catch (Exception ex)
            {
                iMessage.MsgBox(this, ex.Message);
                return;
            }
            if (!verified)
            {
                iMessage.MsgBox(this, iMessage.GetString("Default_LoginError"));
                return;
            }
            string userTable = System.Configuration.ConfigurationManager.AppSettings["UserTable"];
            string useridField = System.Configuration.ConfigurationManager.AppSettings["UserID"];
            string userpwdField = System.Configuration.ConfigurationManager.AppSettings["UserPwd"];
            Execute(connectString, "update " + userTable + " set " + userpwdField + "=" + DbSelector.ParameterHead + "pwd where " + useridField + "=" + DbSelector.ParameterHead + "userid",
                "pwd", EnOrDecCode.StringEnCode(NewPwd.Text), "userid", userid);
            Execute(LoginUser.DefaultConnectString, "update stores set firstlogin='0' where storeid=" + DbSelector.ParameterHead + "storeid", "storeid", storeid);
            iMessage.MsgBox(this, iMessage.GetString("Save_Success"), "document.location.href='default.aspx?StoreID=" + Server.UrlEncode(storeid) + "';");
        }
    }
}
