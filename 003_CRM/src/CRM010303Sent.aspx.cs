/*
 * Lists the mails the current user has sent, newest first, in a paged grid, and deletes the
 * selected ones. Every view change (load, refresh, search, page change, successful delete) goes
 * through BindGrid, which queries crmsentmails again for the current user.
 */
using System;
using System.Collections;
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

namespace CRM
{
    public class CRM010303Sent : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected iDataGrid iDataGrid1;
        protected Button DelBtn;
        protected Button RefreshBtn;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                BindGrid();
            }
        }

        /// <summary>
        /// delRecord is a comma-separated list of backup ids, and entries that are not numbers are
        /// skipped. For example, "12,abc,15" yields two deletes, each limited to rows the current
        /// user sent.
        /// </summary>
        protected void DelBtn_Click(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(Request["delRecord"]))
            {
                ArrayList sqllist = new ArrayList();
                string[] delArr = null;
                if (Request["delRecord"] != null)
                {
                    delArr = Request["delRecord"].Split(',');
                }
                foreach (string de in delArr)
                {
                    long backupId;
                    if (long.TryParse(de, out backupId))
                    {
                        sqllist.Add("delete from crmsentmails where backupid=" + backupId + " and senduser='" + SqlText.Quote(Business.Userid) + "'");
                    }
                }

                try
                {
                    BaseDataProvider db = DbSelector.GetDbClass();
                    // All deletes run in one transaction call. If it throws, the message is shown
                    // and the grid is not rebound.
                    db.RunSqlTransaction(sqllist);
                    db.Disconnect();
                    db.Dispose();

                    BindGrid();
                }
                catch (Exception ex)
                {
                    iMessage.MsgBox(this, ex.Message);
                }

            }
        }
        
        protected void RefreshBtn_Click(object sender, EventArgs e)
        {
            BindGrid();
        }

        private void BindGrid()
        {
            // backupid and rcuser are aliased as mailid and senduser, and hpstr is built in SQL as
            // a script link; for example, backupid 42 gives javascript:readerMail(42).
            string sql = @"select crmsentmails.backupid as mailid,crmsentmails.title,crmsentmails.ddatetime,crmsentmails.rcuser as senduser,
                            'javascript:readerMail('||cast(crmsentmails.backupid as varchar)||')' as hpstr 
                            from crmsentmails 

                            where crmsentmails.senduser='" + Business.Userid + "' order by crmsentmails.ddatetime desc";
            BaseDataProvider db = DbSelector.GetDbClass();
            DataView dr = db.GetDataView(sql);
            iDataGrid1.DataSource = dr;
            iDataGrid1.DataBind();
            db.Disconnect();
            db.Dispose();
            dr = null;

            iDataGrid1.Attributes["bordercolor"] = "Gray";
        }

        protected void iDataGrid1_SearchData(object sender, EventArgs e)
        {
            BindGrid();
        }

        protected void iDataGrid1_PageIndexChanged(object source, DataGridPageChangedEventArgs e)
        {
            // The new page index must be set before rebinding so that the grid renders the
            // requested page.
            iDataGrid1.CurrentPageIndex = e.NewPageIndex;
            BindGrid();
        }
    }
}
