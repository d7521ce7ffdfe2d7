/*
 * Lists records for the user's company in a paged grid through incdb.GetincorechDataView, filtered
 * by a date range, a customer range and an employee, and deletes the rows whose checkbox is
 * ticked. Column headers are set from iMessage titles on every request. The Query button, a page
 * change and the grid search all rebind through btnquery, which also registers a browser call to
 * changeRadio. A delete builds one statement per checked row, runs them together through
 * RunSqlTransaction, and then queries again so the grid shows what remains.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Web.SessionState;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;

namespace INC
{
    public partial class INC010201g : System.Web.UI.Page
    {
        /// <summary>
        /// A new instance is created with each page instance and supplies the grid data in
        /// btnquery.
        /// </summary>
        SqlIncDb incdb = new SqlIncDb();
        protected void Page_Load(object sender, System.EventArgs e)
        {

            if (!IsPostBack)
            {
                //執行開啟該程式應處理設定內容
                BaseDataProvider lSql = DbSelector.GetDbClass();
                btn.DataSchema = "inc010201g";
                AccessRight.SetUserRight(btn);
                // Only the end date gets a default, today. The start date is left for the user to
                // enter.
                endddate.iValue = iDateFunctions.Today();

            }
            // This is called outside the IsPostBack check, so the headers are assigned on
            // postbacks too.
            myinit();

        }

        private void myinit()
        {
            FQ_INC010201g_ddate.Text = iMessage.GetTitle("FQ_INC010201g_ddate", "起迄日期");
            FQ_INC010201g_cust.Text = iMessage.GetTitle("FQ_INC010201g_cust", "起迄客戶");
            FQ_INC010201g_empid.Text = iMessage.GetTitle("FQ_INC010201g_empid", "起迄業務");
            // Headers are set by position, so columns 0 to 5 in the markup must keep this order.
            Grid1.Columns[0].HeaderText = Belneren.Web.Utility.iMessage.GetTitle("FD1_INC010201g_choose", "選擇");
            Grid1.Columns[1].HeaderText = Belneren.Web.Utility.iMessage.GetTitle("FD1_INC010201g_hid", "單號");
            Grid1.Columns[2].HeaderText = Belneren.Web.Utility.iMessage.GetTitle("FD1_INC010201g_ddate", "日期");
            Grid1.Columns[3].HeaderText = Belneren.Web.Utility.iMessage.GetTitle("FD1_INC010201g_cust", "客戶");
            Grid1.Columns[4].HeaderText = Belneren.Web.Utility.iMessage.GetTitle("FD1_INC010201g_empid", "簽核人");
            Grid1.Columns[5].HeaderText = Belneren.Web.Utility.iMessage.GetTitle("FD1_INC010201g_amt", "沖帳金額");

        }

        private void btnquery()
        {
            // The company comes from UserProfile rather than an input, and the filter values are
            // passed as entered.
            Grid1.DataSource = incdb.GetincorechDataView(UserProfile.get_Items("compid").ToString(), begddate.iValue, endddate.iValue, begcustid.Text, endcustid.Text, empid.iValue);

            Grid1.DataBind();
            // The script is registered after each bind, so changeRadio runs in the browser
            // whenever the grid is redrawn.
            ScriptManager.RegisterStartupScript(this, typeof(string), "onLoser", " changeRadio();", true);
        }

        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        private void deletegrid()
        {
            BaseDataProvider lSql = DbSelector.GetDbClass();
            string SqlStr = "";
            foreach (System.Web.UI.WebControls.DataGridItem i in Grid1.Items)
            {
                if (((CheckBox)i.FindControl("sel")).Checked)
                {
                    // The hid is read from cell 6 of each row, and each statement ends with a
                    // semicolon. Two checked rows therefore give two delete statements in one
                    // string.
                    SqlStr += "delete from incorech where hid='" + SqlEscape(i.Cells[6].Text) + "' and compid='" + SqlEscape(UserProfile.get_Items("compid").ToString()) + "';";
                }
            }
            // When no row is checked, no database call is made, but the grid is still queried
            // again below.
            if (SqlStr != "")
            {
                try
                {
                    lSql.RunSqlTransaction(SqlStr);
                }
                catch (Exception)
                {
                    // A failure is reported only by a browser alert. The exception is not
                    // rethrown, and the grid is still requeried, showing the rows as they stand.
                    ScriptManager.RegisterStartupScript(this, typeof(string), "onDeleteFail", " alert('刪除失敗');", true);
                }
            }
            btnquery();
            lSql.Disconnect();
            lSql.Dispose();
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {

            switch (btn.ButtonID)
            {
                case Belneren.Web.iButtonID.Query:
                    // A new query restarts at the first page before rebinding.
                    Grid1.CurrentPageIndex = 0;
                    btnquery();
                    break;

                case Belneren.Web.iButtonID.ConfirmDel:
                    deletegrid();
                    break;
            }
        }



        protected void Grid1_PageIndexChanged(object source, DataGridPageChangedEventArgs e)
        {

            // The new index is set first, so btnquery binds that page using the same filters.
            Grid1.CurrentPageIndex = e.NewPageIndex;
            btnquery();
        }


        protected void Grid1_SearchData(object sender, EventArgs e)//沖帳作業里放大鏡
        {
            btnquery();
        }

    }
}
