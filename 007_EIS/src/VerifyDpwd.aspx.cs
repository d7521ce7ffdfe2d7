/*
 * A dialog that checks a one-time code against Session["verifyrandom"], with its labels chosen
 * from Session["verifylg"]. On a match it clears the verification session keys and returns
 * "verifyok" to the opener. Each miss increments a counter, and at five misses the stored code is
 * removed, so no later entry can match.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
namespace EIS
{
    public partial class VerifyDpwd : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // Session["verifylg"] must be set before this page opens; a value other than the three
            // handled leaves the markup's own texts.
            String lg = Session["verifylg"].ToString();
            if (lg.ToLower() == "zh-cn")
            {
                Title = "动态密码";
                LBmyTimer.Text = "倒计时";
                btnVerify.Text = "确定";
                LBS.Text = "秒";
            }
            else if (lg.ToLower() == "zh-tw")
            {
                Title = "動態密碼";
                LBmyTimer.Text = "倒計時";
                btnVerify.Text = "確定";
                LBS.Text = "秒";
            }
            else if (lg.ToLower() == "en-us")
            {
                Title = "Dynameric Passward";
                LBmyTimer.Text = "Timer";
                btnVerify.Text = "OK";
                LBS.Text = "s";
            }
            LB_INPUT.Text = Title;
        }
        protected void btnVerify_Click(object sender, EventArgs e)
        {
            // A null stored code always fails; otherwise the comparison is ordinal and
            // case-sensitive.
            if (Session["verifyrandom"] != null && string.Equals(Session["verifyrandom"].ToString(), dpwd.Text))
            {
                Session.Remove("verifyuserid");
                Session.Remove("verifystoreid");
                Session.Remove("verifyconnectstring");
                Session.Remove("verifyrandom");
                Session.Remove("verifylg");
                ClientScript.RegisterStartupScript(typeof(string), "key", "window.returnValue='verifyok';window.close();", true);
            }
            else
            {
                // Convert.ToInt32 treats a missing counter as 0, so the first miss stores 1.
                Session["verifytries"] = Convert.ToInt32(Session["verifytries"]) + 1;
                if ((int)Session["verifytries"] >= 5) Session.Remove("verifyrandom");
                iMessage.MsgBox(this, "動態密碼錯誤!");
            }
        }
    }
}
