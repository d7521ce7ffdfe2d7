/*
 * Lists the current user's received crmmails rows, newest first, in iDataGrid1 and lets the user
 * delete selected ones. BindGrid is the only place the grid is loaded; first load, search, paging,
 * refresh and a successful delete all call it. Each row's hpstr column is a client-side readerMail
 * link built in SQL from the mail id.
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
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Upload;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;

namespace CRM
{
    public partial class CRM010303IN : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // Binding happens only on the first request; later requests rebind only from the event
            // handlers below.
            if (!IsPostBack)
            {
                BindGrid();
            }
        }        

        protected void DelBtn_Click(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(Request["delRecord"]))
            {
                ArrayList sql=new ArrayList();
                // delRecord is a comma-separated id list, so "12,15" gives two deletes. Each
                // delete is limited to rows whose receiver is the current user, and a non-numeric
                // entry becomes mailid=null, which matches no row.
                foreach (string mailId in Request["delRecord"].Split(','))
                {
                    sql.Add("delete from crmmails where mailid=" + SqlText.Number(mailId) + " and rcuser='" + SqlText.Quote(Business.Userid) + "'");
                }
                try
                {
                    BaseDataProvider conn = DbSelector.GetDbClass();
                    // All deletes run in one transaction, and the grid is rebound only after it
                    // succeeds; any error is shown as a message instead.
                    conn.RunSqlTransaction(sql);
                    conn.Disconnect();
                    conn.Dispose();
                    BindGrid();
                }
                catch (Exception ex)
                { 
                    iMessage.MsgBox(this,ex.Message);
                }
            }            
        }

        private void BindGrid()
        {
            // The left join keeps mails whose sender has no apuser row, with senduser left null;
            // '||' and cast build the text javascript:readerMail(id) for each row.
            string sqlstr = @"select crmmails.mailid,crmmails.title,crmmails.ddatetime,apuser.uname as senduser,
                            'javascript:readerMail('||cast(crmmails.mailid as varchar)||')' as hpstr,crmmails.isreader 
                            from crmmails 
                            left join apuser on apuser.userid=crmmails.senduser
                            where crmmails.rcuser='" + SqlText.Quote(Business.Userid) + "' order by crmmails.ddatetime desc";
            BaseDataProvider conn = DbSelector.GetDbClass();
            System.Data.DataView dv = conn.GetDataView(sqlstr);
            this.iDataGrid1.DataSource = dv;
            this.iDataGrid1.DataBind();
            conn.Disconnect();
            conn.Dispose();
            dv = null;
            iDataGrid1.Attributes["bordercolor"] = "Gray";
        }

        protected void iDataGrid1_SearchData(object sender, EventArgs e)
        {
            BindGrid();
        }

        protected void iDataGrid1_PageIndexChanged(object source, DataGridPageChangedEventArgs e)
        {
            // The new page index must be set before rebinding so that DataBind renders that page.
            iDataGrid1.CurrentPageIndex = e.NewPageIndex;
            BindGrid();            
        }

        protected void RefreshBtn_Click(object sender, EventArgs e)
        {
            BindGrid();
        }
    }
}
