/*
 * Runs the dialog that sends a one-time verification code. It depends on the session keys
 * verifylg, verifystoreid, verifyuserid and verifyconnectstring. On the first load it enables the
 * mail option when the user has an address, and the SMS option when the store has positive credit
 * and SMS is allowed. If neither option is available, the dialog closes and reports verifyok.
 * Clicking send creates a six-digit code and stores it in session. It then builds a mail or SMS
 * XML message, hands it to the WCF service, and redirects to VerifyDpwd.aspx.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.Services;
using System.Web.Script.Serialization;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using EIS.WcfService;

namespace EIS
{
    public partial class VerifySend : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // Localization runs on every request, postbacks included. Any language other than the
            // three listed keeps the markup's title and button text.
            string SystemLg = Session["verifylg"].ToString();
            if (SystemLg.ToLower() == "zh-cn")
            {
                this.Title = "发送确认信息";
                BtnSend.Text = "确定";
            }
            else if (SystemLg.ToLower() == "zh-tw")
            {
                this.Title = "發送確認訊息";
                BtnSend.Text = "確定";
            }
            else if (SystemLg.ToLower() == "en-us")
            {
                this.Title = "Send Confirm Message";
                BtnSend.Text = "OK";
            }
            if (!IsPostBack)
            {
                //判断金额
                string vStoreID = Session["verifystoreid"].ToString();
                string userid = Session["verifyuserid"].ToString();
                string vsc = Session["verifyconnectstring"].ToString(); ;
                string strtoShop = "";
                BaseDataProvider db = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
                strtoShop = "select fn_gettotcredit('" + vStoreID.Replace("'", "''") + "')";
                // fn_gettotcredit gives the store's total credit, which must be above zero for the
                // SMS option.
                decimal dotcredit = Convert.ToDecimal(db.ExecuteScalar(strtoShop));
                //判断是否允许使用短信
                strtoShop = "select coalesce(allowsms,'0') from stores where storeid='" + vStoreID.Replace("'", "''") + "'";
                string allowsms = db.ExecuteScalar(strtoShop).ToString();
                db.Disconnect();
                db.Dispose();
                db = DbSelector.GetDbClass(vsc);
                strtoShop = "select coalesce(mail,'') as mail from apuser where userid='" + Session["verifyuserid"].ToString().Replace("'", "''") + "'";
                string strmail = db.ExecuteScalar(strtoShop).ToString();
                db.Disconnect();
                db.Dispose();
                if (dotcredit > 0 && allowsms == "1")
                {
                    // Items[1] is the SMS option. It is enabled only when the credit is positive
                    // and allowsms is "1".
                    sendRBL.Items[1].Enabled = true;
                }
                else
                {
                    sendRBL.Items[1].Enabled = false;
                }
                if (string.IsNullOrEmpty(strmail))
                {
                    // Items[0] is the mail option. It is disabled when the user's stored address
                    // is empty.
                    sendRBL.Items[0].Enabled = false;
                }
                else
                {
                    sendRBL.Items[0].Enabled = true;
                }
                if (sendRBL.Items[0].Enabled == false && sendRBL.Items[1].Enabled == false)
                {
                    // If neither channel is available, the dialog closes and returns verifyok to
                    // its caller without sending any code.
                    ClientScript.RegisterStartupScript(typeof(string), "key", "window.returnValue='verifyok';window.close();", true);
                }
            }
        }

        /// <summary>
        /// Reads the user's contact details, issues a new code, and sends it through the chosen
        /// channel. A missing address or number, or a failed service call, shows a message box and
        /// stops before the redirect.
        /// </summary>
        protected void BtnSend_Click(object sender, EventArgs e)
        {
            string MessageSubject = "";
            string MessageBody = "";
            string mailto = "";
            string mobile = "";
            string uname = "";
            string sexty = "0";
            //发送确认消息并到新界面
            BaseDataProvider db = DbSelector.GetDbClass(Session["verifyconnectstring"].ToString());
            // coalesce turns nulls into empty strings and a '0' gender flag. If the user has no
            // row, every value keeps its default, so the empty address or number triggers the
            // warning below.
            string mailandtel = "select coalesce(mail,'') as mail,coalesce(mobile,'') as motel,\r\n                                coalesce(uname,'') as uname,coalesce(sexty,'0') as sexty\r\n                                from apuser where userid='" + Session["verifyuserid"].ToString().Replace("'", "''") + "'";
            IDataReader rdm = db.GetDataReader(mailandtel);
            if (rdm.Read())
            {
                mailto = rdm["mail"].ToString();
                mobile = rdm["motel"].ToString();
                uname = rdm["uname"].ToString();
                sexty = rdm["sexty"].ToString();
            }
            rdm.Close();
            db.Disconnect();
            db.Dispose();
            // NextSecureInt(100000, 999999) always gives a six-digit number.
            string verifycode = NextSecureInt(100000, 999999).ToString();
            // The new code replaces any earlier one in session. Removing verifytries clears any
            // attempt count kept under that key.
            Session["verifyrandom"] = verifycode;
            Session.Remove("verifytries");
            // The gender flag "0" gives the 小姐 (Miss) form of address; any other value gives 先生
            // (Mr).
            if (sexty == "0")
            {
                sexty = "小姐";
            }
            else
            {
                sexty = "先生";
            }
            string MessageXml = "";
            string warn="";
            // Any selection other than mail, including no selection, takes the SMS path.
            if (sendRBL.SelectedValue == "mail")
            {
                if(mailto=="")
                {
                    if (Session["verifylg"].ToString().ToLower() == "zh-cn")
                    {
                        warn = "没有设定邮件地址！";
                    }
                    else if (Session["verifylg"].ToString().ToLower() == "zh-tw")
                    {
                        warn = "沒有設定郵件地址!";
                    }
                    else
                    {
                        warn = "Not set E-mail address";
                    }
                    iMessage.MsgBox(this, warn);
                    return;
                }
                // The title is inserted as plain text. The address and body go inside CDATA, so
                // the HTML table in the body does not break the XML.
                string xmlmodle = "<ds><sendmail><mailtitle>{0}</mailtitle><mailto><![CDATA[{1}]]></mailto><mailmemo><![CDATA[{2}]]></mailmemo></sendmail></ds>";
                string memomodle = "<table style='font-size:14pt'><tr><td colspan=2>{0}</td></tr><tr><td width='20px' ></td><td >{1}</td></tr><tr><td width='20px' ></td><td >{2}</td></tr></table>";

                if (Session["verifylg"].ToString().ToLower() == "zh-cn")
                {
                    MessageBody = string.Format(memomodle, "亲爱的" + uname + sexty + ",您好!", "动态密码:" + verifycode + ".", "来自Contoso会员中心");
                    MessageSubject = "动态密码确认";
                }
                else if (Session["verifylg"].ToString().ToLower() == "zh-tw")
                {
                    MessageBody = string.Format(memomodle, "親愛的" + uname + sexty + ",您好!", "動態密碼:" + verifycode + ".", "來自Contoso會員中心");
                    MessageSubject = "動態密碼確認";
                }
                else if (Session["verifylg"].ToString().ToLower() == "en-us")
                {
                    MessageBody = string.Format(memomodle, "Hello.Dear "+uname+"!", "dynameric passward:" + verifycode + ".", "from Contoso");
                    MessageSubject = "Confirm dynameric passward";
                }
                // Fills the XML template with the subject, address and HTML body chosen above for
                // the session language.
                MessageXml = string.Format(xmlmodle, MessageSubject, mailto, MessageBody);
            }
            else
            {
                if (mobile == "")
                {
                    if (Session["verifylg"].ToString().ToLower() == "zh-cn")
                    {
                        warn = "没有设定手机号码！";
                    }
                    else if (Session["verifylg"].ToString().ToLower() == "zh-tw")
                    {
                        warn = "沒有設定手機號碼!";
                    }
                    else
                    {
                        warn = "Not set mobile phone number!";
                    }
                    iMessage.MsgBox(this, warn);
                    return;
                }
                string xmlmobile = "<ds><sendsms><mobile><![CDATA[{0}]]></mobile><smsmemo><![CDATA[{1}]]></smsmemo></sendsms></ds>";
                // The SMS text is always in traditional Chinese, whatever the session language.
                MessageBody = "親愛的" + uname + sexty + ",您好!動態密碼:" + verifycode + ".來自Contoso會員中心";
                MessageXml = string.Format(xmlmobile, mobile, MessageBody);
            }
            //到中央端发送
            try
            {
                WcfServiceClient wcfclient = new WcfServiceClient();
                // Each message gets a new GUID as its identifier.
                wcfclient.SendMessage(Guid.NewGuid().ToString(), MessageXml);
            }
            catch (Exception ex)
            {
                iMessage.MsgBox(this, ex.Message);
                return;
            }
            // Passing true ends the current response once the redirect is issued.
            this.Response.Redirect("VerifyDpwd.aspx", true);
        }

        /// <summary>
        /// Reads four bytes from the cryptographic generator as an unsigned integer and reduces it
        /// into the range. The upper bound is never returned.
        /// </summary>
        private static int NextSecureInt(int minValue, int maxValue)
        {
            byte[] buffer = new byte[4];
            using (System.Security.Cryptography.RandomNumberGenerator rng = System.Security.Cryptography.RandomNumberGenerator.Create())
            {
                rng.GetBytes(buffer);
            }
            uint range = (uint)(maxValue - minValue);
            // Example: with 100000 and 999999 the range is 899999. A raw value of 900000 gives
            // 900000 % 899999 = 1, so the result is 100001. Results run from 100000 to 999998.
            return minValue + (int)(BitConverter.ToUInt32(buffer, 0) % range);
        }

    }
}
