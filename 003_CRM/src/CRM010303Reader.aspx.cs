/*
 * Shows one mail that belongs to the current user and lets a received mail be turned into a
 * document. On the first request, the SentOrIN parameter picks either the received table
 * (crmmails) or the sent copy (crmsentmails), and the title, date, counterpart and memo fields are
 * filled from it. Attachments are listed from crmmailsfile through the mail's session id, and a
 * received mail has its read flag set. Each of the three buttons sends a fixed code and the MailId
 * from the query string to the database function sp_crm010303 through GoToHid.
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
using System.Data.SqlClient;
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using Npgsql;


namespace CRM
{
    public class CRM010303Reader : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected Button SJBtn;
        protected Button KFBtn;
        protected Button KSBtn;
        protected iTextBox Title;
        protected iTextBox ddatetime;
        protected iLabel SendUserLBL;
        protected iTextBox uname;
        protected iTextBox Memo;
        protected Label ListAttatch;

        protected void Page_Load(object sender, EventArgs e)
        {
            // All loading happens on the first request; button postbacks go straight to their
            // click handlers without querying the mail again.
            if (!IsPostBack)
            {   
                string strsql="";
                long mailId;
                // A missing or non-numeric MailId leaves mailId at 0, so the queries then match
                // only a mail whose id is 0.
                long.TryParse(Request["MailId"], out mailId);

                // Only SentOrIN equal to IN reads a received mail: apuser is joined to show the
                // sender's name, and only rows addressed to the current user are kept. The two
                // document buttons are visible only in this case.
                if(Request["SentOrIN"] == "IN"){
                    strsql = @"select c.title,c.ddatetime,apuser.uname as senduser,c.memo,c.sessionid
                                from crmmails c
                                left join apuser on apuser.userid=c.senduser
                                where c.mailid="+mailId+" and c.rcuser='" + SqlText.Quote(Business.Userid) + "' ";
                   SendUserLBL.iValue = "寄件人：";
                   KFBtn.Visible = true;
                   KSBtn.Visible = true;
                }
                else
                {
                    // Any other value, including a missing one, reads the sent copy by backupid.
                    // rcuser is aliased as senduser, so the reading code below fills uname with
                    // the recipient.
                    strsql = @"select title,ddatetime,rcuser as senduser,memo,sessionid
                                from crmsentmails 
                                where backupid=" + mailId + " and senduser='" + SqlText.Quote(Business.Userid) + "' ";
                    SendUserLBL.iValue = "收件人：";
                    KFBtn.Visible = false;
                    KSBtn.Visible = false;
                }
                string sessionId = "";
                BaseDataProvider db = DbSelector.GetDbClass();
                IDataReader dr = db.GetDataReader(strsql);
                // Only the first row is used. With no row, the fields are left as they are and
                // sessionId stays empty, so no attachments are listed.
                if (dr.Read())
                {
                    if (!(dr["title"] is DBNull))
                    {
                        Title.iValue = dr["title"].ToString();
                    }
                    else
                    {
                        Title.iValue ="";
                    }
                    if (!(dr["ddatetime"] is DBNull))
                    {
                        ddatetime.iValue = dr["ddatetime"].ToString();
                    }
                    else
                    {
                        ddatetime.iValue = "";
                    }
                    if (!(dr["senduser"] is DBNull))
                    {
                        uname.iValue = dr["senduser"].ToString();
                    }
                    else
                    {
                        uname.iValue = "";
                    }
                    if (!(dr["memo"] is DBNull))
                    {
                        Memo.iValue = dr["memo"].ToString();
                    }
                    else
                    {
                        Memo.iValue = "";
                    }
                    if (!(dr["sessionid"] is DBNull))
                    {
                        sessionId = dr["sessionid"].ToString();
                    }
                    else
                    {
                        sessionId = "";
                    }
                }
                // The reader is closed before the same provider runs the attachment query and the
                // read-flag update.
                dr.Close();

                if (sessionId != "")
                {
                    string fileLis = "";
                    string strsql2 = "select filename,bodyno from crmmailsfile where sessionid=@sessionid";
                    NpgsqlCommand cmd2 = (NpgsqlCommand)db.GetCommand(strsql2);
                    cmd2.Parameters.AddWithValue("@sessionid", sessionId);
                    if (cmd2.Connection.State == ConnectionState.Closed)
                    {
                        cmd2.Connection.Open();
                    }
                    IDataReader dr2 = cmd2.ExecuteReader();
                    // Numbering starts at 1, and each entry links to the client function downFile
                    // with the session id and bodyno. Two files give entries 1. and 2., each
                    // ending in <br>.
                    for (int i = 1; dr2.Read(); i++)
                    {
                        fileLis += i.ToString()+
                            ".<a href='javascript:downFile(\""+sessionId+"\",\""+dr2[1].ToString()+"\")'>"+HttpUtility.HtmlEncode(dr2[0].ToString())+"</a><br>";
                    }
                    dr2.Close();
                    if (fileLis != "")
                    {
                        ListAttatch.Text = fileLis;
                    }
                }

                if (Request["SentOrIN"] == "IN")
                {
                    // Uses the same mail id and receiver filter as the select, so only the current
                    // user's own received mail is flagged.
                    db.ExecuteSQL("update crmmails set isreader='1' where mailid=" + mailId + " and rcuser='" + SqlText.Quote(Business.Userid) + "'");
                }
                db.Disconnect();
                db.Dispose();


            }
        }

        protected void SJBtn_Click(object sender, EventArgs e)
        {
           GoToHid("SJ");
        }

        protected void KFBtn_Click(object sender, EventArgs e)
        {
            GoToHid("KF");
        }

        protected void KSBtn_Click(object sender, EventArgs e)
        {
            GoToHid("KS");
        }

        private void GoToHid(string hCode){
            BaseDataProvider db = DbSelector.GetDbClass();

            long mailId;
            long.TryParse(Request["MailId"], out mailId);
            // The subquery yields the mail id only when the current user received that mail;
            // otherwise NULL goes to the function. hCode is always one of the three fixed codes
            // passed by the click handlers.
            string sql = "select sp_crm010303('"+hCode+"',(select mailid from crmmails where mailid="+mailId+" and rcuser='"+SqlText.Quote(Business.Userid)+"'))";
            try
            {
                db.ExecuteSQL(sql);
                iMessage.MsgBox(this, "單據已生成!");
            }
            catch (Exception ex)
            {
                iMessage.MsgBox(this, ex.Message);
            }
            finally
            {
                db.Disconnect();
                db.Dispose();
            }
        }
    }
}
