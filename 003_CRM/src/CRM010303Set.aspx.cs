/*
 * Lets the current user view and save the sender address, SMTP login and server settings that the
 * compose page reads from apuser when it sends external mail.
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
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Upload;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using System.Collections.Specialized;

namespace CRM
{
    public partial class CRM010303Set : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                string snl;

                // Only the current user's apuser row is read, and IPanel1.SelectRecord receives
                // the open reader before it is closed.
                snl = "select userid,mail,mailuser,mailpwd,mailsmtp,mailport from apuser where userid='" + SqlText.Quote(Business.Userid) + "'";
                BaseDataProvider db = DbSelector.GetDbClass();
                System.Data.IDataReader dr = db.GetDataReader(snl);
                IPanel1.SelectRecord(dr);
                dr.Close();
                db.Disconnect();
                db.Dispose();
            }
        }
        //保存事件
        protected void OKBtn_Click(object sender, EventArgs e)
        {
            NameValueCollection section = new NameValueCollection();
            // userid goes into the collection next to the edited fields and is handed to NV_Update
            // with the table name apuser. The port is stored as raw text, so a non-numeric value
            // only fails later, when the compose page converts it.
            section.Add("userid", Business.Userid);
            section.Add("mail", mail.iValue);
            section.Add("mailuser", mailuser.iValue);
            section.Add("mailpwd", mailpwd.iValue);
            section.Add("mailsmtp", mailsmtp.iValue);
            section.Add("mailport", mailport.iValue);

            BaseDataProcess db = DbSelector.GetDbProcess();
            try
            {                
                db.NV_Update(section, "apuser", null);                
                iMessage.MsgBox(this, "存檔成功！");
            }
            catch (Exception ex)
            {
                // A failed update shows the exception text instead of the success message.
                iMessage.MsgBox(this, ex.Message);
            }
            section = null;
        }
    }
}
