/*
 * Loads and saves one calendar entry, made of a title and a memo, in apsalecalendar for the
 * current user and the date taken from the DDate query string. On the first request Page_Load
 * looks for an existing row. If it finds one, it fills the two text boxes and records edit mode in
 * ViewState; if not, it clears them and records add mode. SaveBtn_Click reads that mode to choose
 * between an insert and an update, then reports the outcome in a message box.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Belneren;
using Belneren.Web;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI;
using Microsoft.VisualBasic;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Business;
using System.Text;
namespace EIS
{
	public class RiCheng : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		
		protected Belneren.Web.UI.WebControls.iTextBox RLTitle;
		protected Belneren.Web.UI.WebControls.iTextBox Memo;
		protected System.Web.UI.WebControls.Button SaveBtn;

        /// <summary>
        /// Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
        /// becomes O''Neil; null passes through unchanged.
        /// </summary>
        private static string SqlText(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        protected void Page_Load(object sender, System.EventArgs e)
        {
            if (!IsPostBack)
            {
                SaveBtn.Text = iMessage.GetTitle("EIS_save");
                string Sql = "select title,memo from apsalecalendar where empid = '"
                    + SqlText(Belneren.Web.Business.Business.Userid) + "' and ddate = '" + SqlText(Request.QueryString["DDate"]) + "'";                               

                BaseDataProvider dbd = DbSelector.GetDbClass();
                IDataReader dbw = dbd.GetDataReader(Sql);
                if (dbw.Read())
                {
                    // DBNull columns become empty strings, so the text boxes never receive a null
                    // value.
                    if (!(dbw[0] is DBNull)) { RLTitle.iValue = dbw[0].ToString(); } else { RLTitle.iValue = ""; }
                    if (!(dbw[1] is DBNull)) { Memo.iValue = dbw[1].ToString(); } else { Memo.iValue = ""; }
                    // The mode string survives postbacks in ViewState, so the save handler knows a
                    // row already exists and updates it instead of inserting a second one.
                    ViewState["PgMode"] = "PageMode.Edit";
                }
                else
                {
                    RLTitle.iValue = "";
                    Memo.iValue = "";
                    ViewState["PgMode"] = "PageMode.Add";
                }
                dbw.Close();
                dbd.Disconnect();
            }
        }
        protected void SaveBtn_Click(object sender, EventArgs e)
        {
            BaseDataProvider dbd = DbSelector.GetDbClass();
            string Sql, Res;
            Res = "";
            // Sql briefly holds the raw DDate value; both branches below read it as the date and
            // then overwrite it with the statement.
            Sql = Request.QueryString["DDate"];
            // The mode is set only during the first-request branch of Page_Load, so saving depends
            // on that load having run.
            if (ViewState["PgMode"].ToString() == "PageMode.Add")
            {
                Sql = "insert into apsalecalendar(empid,ddate,title,memo) values('"
                                + SqlText(Belneren.Web.Business.Business.Userid) + "','" + SqlText(Sql) + "','" + SqlText(RLTitle.iValue)
                                + "','" + SqlText(Memo.iValue) + "')";
            }
            else
            {
                Sql = "update apsalecalendar set title = '" + SqlText(RLTitle.iValue) + "',memo = '" + SqlText(Memo.iValue)
                    + "' where empid = '" + SqlText(Belneren.Web.Business.Business.Userid) + "' and ddate = '" + SqlText(Sql) + "'";                                
            }
            // This script is passed to the message box only on success; it clears the window's
            // return value and closes the window.
            Res = "window.returnValue='';window.close();";
            try
            {
                dbd.ExecuteSQL(Sql);
                dbd.Disconnect();
                iMessage.MsgBox(this, iMessage.GetString("Save_Success"), Res);
            }
            catch (Exception ex)
            {
                // The connection is released on both paths; on failure only the exception text is
                // shown, without the close script, so the window stays open.
                dbd.Disconnect();
                iMessage.MsgBox(this, ex.Message);
            }

        }
        
    }
}
