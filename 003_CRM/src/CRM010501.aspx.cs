/*
 * Composes a bulk mail to customers and stores it as a crmdms record. The first request applies
 * toolbar rights, creates the key in GUIDTxt, fills the AR, sx and level filters from apcodeb, and
 * prefills the reply address and sender name from apuser. Every postback rebuilds the attachment
 * table from the crmdmsfile rows that carry that key. The Query button collects matching customer
 * addresses into mailto, and the Run button validates the form and inserts the crmdms row with the
 * same key. delAttach lets client script remove one attachment row.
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
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using System.Text.RegularExpressions;
using System.Web.Services;
using System.Data.Common;
using Npgsql;
using NpgsqlTypes;

namespace CRM
{
    public class CRM010501 : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected ScriptManager ScriptManager1;
        protected iBatchToolBar btn;
        protected iDropDownList crlevel;
        protected iDropDownList codesx;
        protected iCheckBoxList codeAR;
        protected iTextBox email;
        protected iTextBox begpostid;
        protected iTextBox shortname;
        protected iLabel MessageLBL;
        protected iTextBox mail;
        protected iTextBox mailtitle;
        protected iTextBox mailuname;
        protected iTextBox mailmemo;
        protected HtmlTable AttachTB;
        protected iTextBox mailto;
        protected iTextBox GUIDTxt;

        protected void Page_Load(object sender, EventArgs e)
        {
            // This item is inserted on every request, postbacks included, at position 2 of the
            // toolbar's item list.
            btn.mItems.Insert(2, new ItemNew());
           
            if (!IsPostBack)
            {
                btn.DataSchema = "CRM010501";
                btn.UserID = Business.Userid;
                AccessRight.SetUserRight(btn);
                // Despite the field name, the key is the user id, an underscore and a random
                // non-negative int, for example u01_123456. crmdmsfile rows are found by this key,
                // and it is saved with the crmdms row.
                GUIDTxt.Text = Business.Userid+"_"+new Random().Next().ToString();

                //绑定AR下类别
                BaseDataProvider db = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
                DataView dr = null;
                string sql;
                // AR codes come back wrapped in single quotes by chr(39), so a checked code
                // appears as 'A1'. The Query branch strips the quotes again before using the
                // values.
                sql = "select othername,chr(39)||code||chr(39) as code from apcodeb where otherid='ar'";
                dr = db.GetDataView(sql);
                codeAR.DataBind(dr, "");

                //绑定代碼類別
                sql = "select othername,code from apcodeb where otherid='sx'";
                dr = db.GetDataView(sql);
                codesx.DataBind(dr, true);
                //绑定级别
                sql = "select othername,code from apcodeb where otherid='c'";
                dr = db.GetDataView(sql);
                crlevel.DataBind(dr, true);


                //添加郵箱信息   
                sql = "select mail,uname from apuser where userid='" + Business.Userid + "'";
                dr = db.GetDataView(sql);
                // With no apuser row, or with null columns, the fields stay empty. uname is also
                // kept in ViewState because Run writes addname from there rather than from the
                // editable textbox.
                if (dr.Count > 0)
                {

                    if (!(dr[0]["mail"] is DBNull))
                    {
                        mail.iValue = dr[0]["mail"].ToString();
                    }
                    if (!(dr[0]["uname"] is DBNull))
                    {
                        mailuname.iValue = dr[0]["uname"].ToString();
                        ViewState["uname"] = mailuname.iValue;
                    }
                }
                dr.Dispose();
                db.Disconnect();
                db.Dispose();
            }
            else
            {
                // Rows added to AttachTB are not kept across postbacks. Every postback therefore
                // reads the attachments for the key again and rebuilds the table before any click
                // handler runs.
                BaseDataProvider db = DbSelector.GetDbClass(LoginUser.DefaultConnectString);

                string sql1 = "select * from crmdmsfile where sessionid=@sessionid";
                NpgsqlCommand cmd1 = (NpgsqlCommand)db.GetCommand(sql1);
                cmd1.Parameters.AddWithValue("@sessionid", GUIDTxt.iValue ?? "");
                DataTable dt2 = new DataTable();
                new NpgsqlDataAdapter(cmd1).Fill(dt2);
                DataView dr2 = dt2.DefaultView;
                int i = 0;
                // Each row holds a running number, the file name, and a delete link that calls
                // delAttatch with the file name, the bodyno and the clicked cell. The third file
                // is numbered 3.
                foreach (DataRowView dr3 in dr2) {
                    HtmlTableRow tRow = new HtmlTableRow();
                    HtmlTableCell tCell = new HtmlTableCell();
                    i++;
                    tCell.InnerText = i.ToString()+".";
                    tRow.Cells.Add(tCell);
                    tCell = new HtmlTableCell();
                    tCell.InnerText = dr3["filename"].ToString();
                    tRow.Cells.Add(tCell);
                    tCell = new HtmlTableCell();
                    tCell.InnerHtml = "<a href='#'>delete</a>";
                    tCell.Attributes["onclick"] = "delAttatch('" + dr3["filename"].ToString() + "', "+dr3["bodyno"].ToString()+", this)";
                    tRow.Cells.Add(tCell);
                    AttachTB.Rows.Add(tRow);
                }

                dr2.Dispose();
                db.Disconnect();
                db.Dispose();
            }  
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            BaseDataProvider db = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
            MessageLBL.Text = "";

            if (btn.ButtonID == iButtonID.Query)
            {
                string sql;
                // Customers with a null or empty email are always excluded.
                sql = "select email from cust where coalesce(email,'')<>''";
                NpgsqlCommand qcmd = (NpgsqlCommand)db.GetCommand(sql);
               
                if (crlevel.iValue != "")
                {
                    // The level and sx filters are appended only when a value is chosen, each with
                    // its own parameter.
                    sql = sql + " and codec=@codec";
                    qcmd.Parameters.AddWithValue("@codec", crlevel.iValue ?? "");
                }
                if (codesx.iValue != "")
                {
                    sql = sql + " and codesx=@codesx";
                    qcmd.Parameters.AddWithValue("@codesx", codesx.iValue ?? "");
                }
                if (codeAR.iValue != "")
                {
                    sql = sql + " and codear = any(@codear)";
                    // Checked AR values such as 'A1','B2' are split and trimmed of spaces and
                    // quotes into {A1, B2}, then matched with = any against the array parameter.
                    qcmd.Parameters.AddWithValue("@codear", codeAR.iValue.Split(',').Select(c => c.Trim().Trim('\'')).ToArray());
                }
                // The shortname, email and postid filters are always applied as substring matches.
                // An empty box gives '%%', which matches any non-null value, and coalesce turns a
                // null shortname or postid into '' so those rows still match.
                sql = sql + " and coalesce(shortname,'') like '%'||@shortname||'%'";
                qcmd.Parameters.AddWithValue("@shortname", shortname.iValue ?? "");
                sql = sql + " and email like '%'||@email||'%'";
                qcmd.Parameters.AddWithValue("@email", email.iValue ?? "");
                sql = sql + " and coalesce(postid,'') like '%'||@postid||'%'";
                qcmd.Parameters.AddWithValue("@postid", begpostid.iValue ?? "");
                // The command was created with the base SQL, so its text is replaced once all
                // conditions and parameters are in place.
                qcmd.CommandText = sql;
                
                DataView dr;
                DataTable dt = new DataTable();
                new NpgsqlDataAdapter(qcmd).Fill(dt);
                dr = dt.DefaultView;

                string emails = "";
                foreach (DataRowView drv in dr)
                {
                    emails += drv[0].ToString() + ",";
                }
                string recount = dr.Count.ToString();
                mailto.iValue = emails;
                MessageLBL.Text = "共搜尋到" + recount+"會員,填寫完Mail内容后,按執行按鈕可提交發送！";
                dr.Dispose();
            }
            else if (btn.ButtonID == iButtonID.Run)
            {
                // Checks run in this order: title, reply address, recipients, address format. The
                // first failure shows a message and returns without inserting.
                if (mailtitle.iValue == "")
                {
                    iMessage.MsgBox(this, "郵件主旨不能為空！");
                    return;
                }
                if (mail.iValue == "")
                {
                    iMessage.MsgBox(this, "回復Mail地址不能為空！");
                    return;
                }
                if (mailto.iValue == "")
                {
                    iMessage.MsgBox(this, "沒有找到收件人,無法提交！");
                    return;
                }

                //判斷信箱格式是否正常
                if (!isEmail(mail.iValue))
                {
                    iMessage.MsgBox(this, "Mail設定錯誤!");
                    return;
                }

                string sql;
                //得到hid
                sql = "select gf_autohid_gid('','CRM010503','" + DateTime.Now.ToString("yyyy-MM-dd").Replace("-", "/") + "')";
                // The date is formatted as yyyy-MM-dd with its dashes replaced, so the
                // number-generating function receives yyyy/MM/dd.
                string hid=db.ExecuteScalar(sql).ToString();
                //判斷有無審核設置
                sql = "select count(*) from apsetidb where prg_name='CRM010503'";
                string status = db.ExecuteScalar(sql).ToString();
                // A count of 0 keeps status 0; any other count, such as 3, becomes 1.
                status = status == "0" ? "0" : "1";

               
                sql = "insert into crmdms(hid,ddate,storeid,mail,mailtitle,mailto,mailuname,addid,addname,adddate,addtime,status,mailmemo,sessionid)";
                sql +="values(@hid,@ddate,@storeid,@mail,@mailtitle,@mailto,@mailuname,@addid,@addname,@adddate,@addtime,@status,@mailmemo,@sessionid)";
                NpgsqlCommand cmd = (NpgsqlCommand)db.GetCommand(sql);
                cmd.Parameters.AddWithValue("@hid", hid);          
                cmd.Parameters.AddWithValue("@ddate", DateTime.Now.ToString("yyyy-MM-dd").Replace("-", "/"));
                cmd.Parameters.AddWithValue("@storeid", LoginUser.ApplicationId);           
                cmd.Parameters.AddWithValue("@mail", mail.iValue);           
                cmd.Parameters.AddWithValue("@mailtitle", mailtitle.iValue);           
                cmd.Parameters.AddWithValue("@mailto", mailto.iValue);
                cmd.Parameters.AddWithValue("@mailuname", mailuname.iValue);           
                cmd.Parameters.AddWithValue("@addid", Business.Userid);           
                cmd.Parameters.AddWithValue("@adddate", DateTime.Now.ToString("yyyy-MM-dd").Replace("-", "/"));           
                cmd.Parameters.AddWithValue("@addtime", DateTime.Now.ToString("HH:mm:ss"));
                // Convert.ToString turns a missing ViewState entry into an empty string, so
                // addname is empty when no user name was found on the first load.
                cmd.Parameters.AddWithValue("@addname",Convert.ToString(ViewState["uname"]));
                cmd.Parameters.AddWithValue("@status", status);
                cmd.Parameters.AddWithValue("@mailmemo", mailmemo.iValue);
                // The key in GUIDTxt links this crmdms row to the attachment rows stored under the
                // same session id.
                cmd.Parameters.AddWithValue("@sessionid", GUIDTxt.iValue);
                
                if (cmd.Connection.State == ConnectionState.Closed)
                {
                    cmd.Connection.Open();
                }
                cmd.CommandType = CommandType.Text;
                cmd.ExecuteNonQuery();

                iMessage.MsgBox(this, "提交成功!");
                
            }
            db.Disconnect();
            db.Dispose();
        }

        public bool isEmail(string inputEmail)
        {
            string strRegex = @"^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$";
            Regex re = new Regex(strRegex);
            if (re.IsMatch(inputEmail))
                return (true);
            else
                return (false);
        }

        /// <summary>
        /// Page method called from client script. A non-numeric BodyNo becomes 0, the row is
        /// deleted by session id and body number, and true is returned whenever the delete does not
        /// throw.
        /// </summary>
        [WebMethod]
        public static bool delAttach(string SessionID, string FileName, string BodyNo)
        {
            long bodyNo;
            long.TryParse(BodyNo, out bodyNo);
            string strsql = "delete from crmdmsfile where sessionid=@sessionid and bodyno="+bodyNo;
            BaseDataProvider db = DbSelector.GetDbClass();
            NpgsqlCommand cmd = (NpgsqlCommand)db.GetCommand(strsql);
            cmd.Parameters.AddWithValue("@sessionid", SessionID ?? "");
            if (cmd.Connection.State == ConnectionState.Closed)
            {
                cmd.Connection.Open();
            }
            cmd.ExecuteNonQuery();
            db.Disconnect();
            db.Dispose();
            return true;
        }
     }
}
