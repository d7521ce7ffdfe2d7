/*
 * Composes a message for either in-system delivery or outgoing SMTP mail, with attachments tracked
 * in crmmailsfile under a per-compose session key held in GUIDTxt. On the first request it creates
 * that key. When SentOrIN and MailID point at one of the user's received or sent mails, it also
 * prefills title and memo and copies that mail's attachment rows to the new key. Every postback
 * rebuilds the attachment list for the current key. SendBtn_Click validates input, then inserts
 * crmmails rows or sends through the user's own SMTP settings, and may record a crmsentmails copy.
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
using System.Net.Mail;
using System.Net;
using System.IO;
using System.Text.RegularExpressions;

namespace CRM
{
    public partial class CRM010303New : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            string snl, oldSessionID;
            if (!IsPostBack)
            {
                // The key is the user id, an underscore and a non-negative random integer, for
                // example "u01_1804289383"; every attachment query below reads it back as
                // GUIDTxt.iValue.
                GUIDTxt.Text = Business.Userid + "_" + new Random().Next().ToString();
                snl = "select userid,uname from apuser order by uname";
                rcuserid.DataBind(snl, "");
                snl = "";
                // Only "IN" and "Sent" load an existing mail; any other value leaves snl empty and
                // the form blank. Both queries also require the mail to belong to the current
                // user, as receiver or as sender.
                if (Request["SentOrIN"] == "IN")
                {
                    snl = "select title,memo,sessionid from crmmails where mailid=" + SqlText.Number(Request["MailID"]) + " and rcuser='" + SqlText.Quote(Business.Userid) + "'";
                }
                else if (Request["SentOrIN"] == "Sent")
                {
                    snl = "select title,memo,sessionid from crmsentmails where backupid=" + SqlText.Number(Request["MailID"]) + " and senduser='" + SqlText.Quote(Business.Userid) + "'";
                }
                if (snl != "")
                {
                    oldSessionID = "";
                    BaseDataProvider db = DbSelector.GetDbClass();
                    IDataReader dr = db.GetDataReader(snl);
                    // If no row comes back, for example for another user's mail or a non-numeric
                    // MailID turned into =null, title and memo stay untouched and oldSessionID
                    // stays empty, so nothing is copied.
                    if (dr.Read())
                    {
                        if (!(dr["title"] is DBNull))
                        {
                            title.iValue = dr["title"].ToString();
                        }
                        else
                        {
                            title.iValue = "";
                        }
                        if (!(dr["memo"] is DBNull))
                        {
                            memo.iValue = dr["memo"].ToString();
                        }
                        else
                        {
                            memo.iValue = "";
                        }
                        if (!(dr["sessionid"] is DBNull))
                        {
                            oldSessionID = dr["sessionid"].ToString();
                        }
                    }
                    old_GUIDTxt.Text = oldSessionID;
                    dr.Close();
                    //把舊的附件拷貝過來
                    if (oldSessionID != "")
                    {
                        // INSERT ... SELECT duplicates every attachment row of the old session
                        // under the new key, including filecontent and filepath. bodyno is not in
                        // the column list, so each copy gets whatever the table supplies, and the
                        // next query reads those values back for the delete links.
                        snl = "insert into crmmailsfile(sessionid,filename,filecontent,filepath)";
                        snl += "select '" + SqlText.Quote(GUIDTxt.iValue) + "',filename,filecontent,filepath from crmmailsfile where sessionid='" + SqlText.Quote(oldSessionID) + "';";
                        db.ExecuteSQL(snl);
                        snl = "select filename,bodyno from crmmailsfile where sessionid='" + SqlText.Quote(GUIDTxt.iValue) + "'";
                        dr = db.GetDataReader(snl);
                        int AttachNo = 1;
                        while (dr.Read())
                        {
                            HtmlTableRow tr = new HtmlTableRow();
                            HtmlTableCell td = new HtmlTableCell();
                            td.InnerText = AttachNo.ToString() + ".";
                            tr.Cells.Add(td);
                            td = new HtmlTableCell();
                            td.InnerText = dr[0].ToString();
                            tr.Cells.Add(td);
                            td = new HtmlTableCell();
                            // Each delete link passes the new session key and the row's bodyno,
                            // which are the two values delAttach uses to find the row.
                            td.Attributes["onclick"] = "delAttach('" + GUIDTxt.iValue + "','" + dr[1].ToString() + "',this)";
                            td.InnerHtml = "<a href='#'>delete</a>";
                            tr.Cells.Add(td);
                            AttachTB.Rows.Add(tr);
                            AttachNo = AttachNo + 1;
                        }
                        dr.Close();
                    }
                    db.Disconnect();
                    db.Dispose();
                }
            }
            else
            {
                //准备附件
                BaseDataProvider conn = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
                // Rows added in code are not carried across postbacks, so on every postback the
                // list is rebuilt from crmmailsfile for the current key.
                string sqlstr = "select * from crmmailsfile where sessionid='" + SqlText.Quote(GUIDTxt.iValue) + "'";
                System.Data.DataView dv = conn.GetDataView(sqlstr);
                // AttachNo starts at 0 but is incremented before use, so this list is numbered
                // from 1, like the first-load list.
                int AttachNo = 0;
                foreach (System.Data.DataRowView drv in dv)
                {
                    HtmlTableRow tr = new HtmlTableRow();
                    HtmlTableCell td = new HtmlTableCell();
                    AttachNo = AttachNo + 1;
                    td.InnerText = AttachNo.ToString() + ".";
                    tr.Cells.Add(td);
                    td = new HtmlTableCell();
                    td.InnerText = drv["filename"].ToString();
                    tr.Cells.Add(td);
                    td = new HtmlTableCell();
                    td.InnerHtml = "<a href='#'>delete</a>";
                    // On postback the link passes the file name and bodyno rather than the session
                    // key.
                    td.Attributes["onclick"] = "delAttatch('" + drv["filename"].ToString() + "', " + drv["bodyno"].ToString() + ", this)";
                    tr.Cells.Add(td);
                    AttachTB.Rows.Add(tr);
                }
                dv.Dispose();
                conn.Disconnect();
                conn.Dispose();
            }
        }

        //发送邮件
        protected void SendBtn_Click(object sender, EventArgs e)
        {
            string addrstr = "";                
            // MailType "01" takes recipients from the user checkbox list; any other value uses the
            // free-text address box.
            if (MailType.iValue == "01")
            {
                addrstr = rcuserid.iValue;
            }
            else
            {
                addrstr = rcusertext.iValue;
            }
            // Validation stops at the first problem: no recipients first, then a subject that is
            // blank after trimming.
            if (addrstr == "")
            {
                iMessage.MsgBox(this, "收件人不能為空！");
                return;
            }
            if (title.iValue.Trim() == "")
            {
                iMessage.MsgBox(this, "郵件[主旨]必須要有内容！");
                return;
            }

            if (MailType.iValue == "01")
            {
                NameValueCollection section = new NameValueCollection();
                BaseDataProcess db = DbSelector.GetDbProcess();
                // Each comma-separated user id gets its own crmmails row, which the inbox page
                // lists for that receiver. All of these rows share the session key, so they share
                // one set of attachment rows. The collection is cleared after each insert because
                // NameValueCollection.Add appends to an existing key instead of replacing it.
                foreach (string address in addrstr.Split(','))
                {
                    section.Add("title", title.iValue);
                    section.Add("senduser", Business.Userid);
                    section.Add("rcuser", address);
                    section.Add("memo", memo.iValue);
                    section.Add("sessionid", GUIDTxt.iValue);                    
                    db.NV_Insert(section, "crmmails", null);
                    section.Clear();
                }
                db = null;
            }
            else
            {
                try
                {
                    string toMail = null;
                    foreach (string address in addrstr.Split(',').Select(s => s.Trim()))
                    {
                        if (isEmail(address))
                        {
                            toMail=toMail+address+",";
                        }
                    }
                    if (toMail != "")
                    {
                        //发信               
                        string mailsmtp = "";
                        // The port defaults to 25 and the other settings to empty when the user's
                        // apuser row is missing or has nulls; these are the fields the settings
                        // page saves.
                        string mailport = "25";
                        string frommail = "";
                        string mailuser = "";
                        string mailpwd = "";
                        string mailSubject = title.iValue;
                        string mailbody = memo.iValue;
                        string uname = "";
                        BaseDataProvider db = DbSelector.GetDbClass();
                        string snl = "select uname,mail,mailuser,mailpwd,mailsmtp,mailport from apuser where userid='" + SqlText.Quote(Business.Userid) + "'";
                        IDataReader dr = db.GetDataReader(snl);
                        if (dr.Read())
                        {
                            if (!(dr["mail"] is DBNull))
                            {
                                frommail = dr["mail"].ToString();
                            }
                            if (!(dr["mailuser"] is DBNull))
                            {
                                mailuser = dr["mailuser"].ToString();
                            }
                            if (!(dr["mailpwd"] is DBNull))
                            {
                                mailpwd = dr["mailpwd"].ToString();
                            }
                            if (!(dr["mailsmtp"] is DBNull))
                            {
                                mailsmtp = dr["mailsmtp"].ToString();
                            }
                            if (!(dr["mailport"] is DBNull))
                            {
                                mailport = dr["mailport"].ToString();
                            }
                            if (!(dr["uname"] is DBNull))
                            {
                                uname = dr["uname"].ToString();
                            }
                        }
                        dr.Close();

                        // A non-numeric stored port makes Convert.ToInt32 throw, and an empty
                        // sender address makes the MailAddress constructor throw; both land in the
                        // catch below.
                        SmtpClient smtp = new SmtpClient(mailsmtp, Convert.ToInt32(mailport));
                        smtp.Credentials = new NetworkCredential(mailuser, mailpwd);    // 認証加入
                        smtp.EnableSsl = false;

                        MailAddress FromAddress = new MailAddress(frommail, uname, System.Text.Encoding.UTF8);    //設定使用者名稱、信箱(必須屬實)
                        MailMessage message = new MailMessage();
                        message.From = FromAddress;
                        message.ReplyTo = FromAddress;                        
                        message.IsBodyHtml = false;    //設定是否為HTML格式
                        message.Body = mailbody;    //郵件内容
                        message.BodyEncoding = System.Text.Encoding.UTF8;    //郵件内容的編碼
                        message.Subject = mailSubject;    //郵件標題
                        message.SubjectEncoding = System.Text.Encoding.UTF8;    //郵件標題的編碼
                        //收件人
                        foreach (string address in addrstr.Split(',').Select(s => s.Trim()))
                        {
                            if (isEmail(address))
                            {
                                message.To.Add(address);                                
                            }
                        }
                        // Files are attached from disk by filepath. A row whose path is null (read
                        // as empty) or whose file no longer exists is skipped, because File.Exists
                        // returns false for both.
                        snl = "select filename,filepath from crmmailsfile where sessionid='" + SqlText.Quote(GUIDTxt.iValue) + "'";
                        dr = db.GetDataReader(snl);
                        while (dr.Read())
                        {
                            string fileName="", serverfilepath="";
                            if (!(dr["filename"] is DBNull))
                            {
                                fileName = dr["filename"].ToString();
                            }
                            if (!(dr["filepath"] is DBNull))
                            {
                                serverfilepath = dr["filepath"].ToString();
                            }
                            if (System.IO.File.Exists(serverfilepath))
                            {                            
                                message.Attachments.Add(new System.Net.Mail.Attachment(serverfilepath));
                            }
                        }
                        dr.Close();                        
                        // Disposing the message after Send also disposes its attachments, which
                        // releases the open files.
                        smtp.Send(message);
                        message.Dispose();
                        db.Disconnect();
                        db.Dispose();
                    }
                }
                catch (Exception ex)
                {
                    // Any failure while reading settings or sending shows the exception text and
                    // returns, so no crmsentmails copy is saved for a failed send.
                    iMessage.MsgBox(this, ex.Message);
                    return;
                }
            }
            //保存内部邮件
            if (isSave.iValue == "1")
            {
                // When isSave is "1", one crmsentmails row is written for either mode, with the
                // whole recipient string in rcuser and MailType in mailtype. This is the table the
                // page reads back for SentOrIN "Sent".
                NameValueCollection section = new NameValueCollection();
                section.Add("title", title.iValue);
                section.Add("senduser", Business.Userid);
                section.Add("rcuser", addrstr);
                section.Add("memo", memo.iValue);
                section.Add("sessionid", GUIDTxt.iValue);
                section.Add("mailtype", MailType.iValue);
                BaseDataProcess db = DbSelector.GetDbProcess();
                try
                {
                    db.NV_Insert(section, "crmsentmails", null);
                }
                catch (Exception ex)
                {
                    iMessage.MsgBox(this, ex.Message);
                    return;
                }
                section = null;
                db = null;
            }
            iMessage.MsgBox(this, "發送完成！");
        }

        /// <summary>
        /// A page method called from client script that removes one attachment row by session key
        /// and bodyno. It returns true whether or not a row matched, and a non-numeric BodyNo
        /// becomes =null, which deletes nothing.
        /// </summary>
        [System.Web.Services.WebMethod]
        public static bool delAttach(string SessionID, string FileName, string BodyNo)
        {
            string ConnectString = LoginUser.ConnectString;
            string sqlstr = "delete from crmmailsfile where sessionid='" + SqlText.Quote(SessionID) + "' and bodyno=" + SqlText.Number(BodyNo);
            BaseDataProvider db = DbSelector.GetDbClass();
            db.ExecuteSQL(sqlstr);
            db.Disconnect();
            db.Dispose();
            return true;
        }

        public bool isEmail(string inputEmail)
        {
            string strRegex = @"^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$";
            Regex re = new Regex(strRegex);
            if (re.IsMatch(inputEmail))
                return true;
            else
                return false;
        }

        //发信功能
        private void sendMail(string toMails)
        {
        }
    }
}
