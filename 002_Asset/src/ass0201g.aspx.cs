/*
 * Lists the current company's asstrade rows in Grid1, with optional filters from the search
 * fields. GetSql rebuilds the SqlStr field from the current inputs. Both the Query button and grid
 * paging call it first, so the SQL always matches what is on screen. Query binds a fresh DataView
 * at page 0. ConfirmDel hands the grid and the same SQL to the toolbar's delete action.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using Belneren.Web;
using Belneren.Web.Utility;
using Belneren.Web.UI;
using Belneren.Web.UI.WebControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;


namespace Asset
{
    public class TradeGridPage : System.Web.UI.Page
    {
        protected Belneren.Web.Business.sMasterGridToolBar btn;
        protected Belneren.Web.UI.WebControls.iTextBox hid;
        protected Belneren.Web.UI.WebControls.iTextBox endhid;
        protected Belneren.Web.UI.WebControls.iSelectDate ddate;
        protected Belneren.Web.UI.WebControls.iSelectDate endddate;
        protected Belneren.Web.UI.WebControls.iDropDownInput codeasr;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
        /// <summary>
        /// Holds SQL only for the current request: the page object is created anew per request, so
        /// GetSql must run before any use.
        /// </summary>
        private string SqlStr;


        protected void Page_Load(object sender, EventArgs e)
        {
           
            // Applied on every request, not only the first load.
            Grid1.Attributes["bordercolor"] = "#666666";
           
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ass0201g";
                btn.IsDisplay = false;   //預設不需要Add New

                //登入單位           
                compid.iValue = Business.Compid; 
            }
            
        }
        protected void Grid1_PageIndexChanged(object source, DataGridPageChangedEventArgs e)
        {
            GetSql();

            //根據輸入的QueryCondition查詢
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid(SqlStr);

        }

        private static string SqlText(string value)
        {
            return value == null ? value : value.Replace("'", "''");
        }

        //每次通用時只修改這個地方即可
        private void GetSql()
        {

            string sqlwhere = "";//sql的where條件

           
            // Start and end values form a range. Only the end gives <=, only the start gives >=,
            // and both give between. For example, hid "T001" and endhid "T050" give "asstrade.hid
            // between 'T001' and 'T050' and ". Each clause ends in "and " so the company clause
            // can follow.
            if (endhid.iValue != "" && hid.iValue == "")
            {
              sqlwhere += "asstrade.hid <= '" + SqlText(endhid.iValue) + "' and ";
            }
            else if (endhid.iValue == "" && hid.iValue != "")
            {
              sqlwhere += "asstrade.hid >= '" + SqlText(hid.iValue) + "' and ";
            }
            else if (endhid.iValue != "" && hid.iValue != "")
            {
                sqlwhere += "asstrade.hid between '" + SqlText(hid.iValue) + "' and '" + SqlText(endhid.iValue) + "' and ";
            }

            // Same three-way range rule for the date fields. With both dates empty, no date clause
            // is added.
            if (endddate.iValue != "" && ddate.iValue == "")
            {
                sqlwhere += "asstrade.ddate <= '" + SqlText(endddate.iValue) + "' and ";
            }
            else if (endddate.iValue == "" && ddate.iValue != "")
            {
                sqlwhere += "asstrade.ddate >= '" + SqlText(ddate.iValue) + "' and ";
            }
            else if (endddate.iValue != "" && ddate.iValue != "")
            {
                sqlwhere += "asstrade.ddate between '" + SqlText(ddate.iValue) + "' and '" + SqlText(endddate.iValue) + "' and ";
            }

            if (codeasr.iValue != "")
            {
                sqlwhere += "asstrade.codeasr='" + SqlText(codeasr.iValue) + "' and ";
            }
            
            
            string basesqlwhere = "";

            // The company filter is added regardless of the search fields, so results never span
            // companies.
            basesqlwhere = basesqlwhere + "asstrade.compid='" + SqlText(Business.Compid) + "' and ";

            // Strips the trailing " and " (5 characters), e.g. "asstrade.compid='C1' and " becomes
            // "asstrade.compid='C1'".
            basesqlwhere = basesqlwhere.Substring(0, basesqlwhere.Length - 5); //去掉最後的and

            // The user clauses already end in "and ", so the company clause always closes the
            // where text.
            if (sqlwhere != "")  //代表有輸入查詢語句
            {
                sqlwhere = " where " + sqlwhere + basesqlwhere;
            }
            else                //沒有輸入查詢語句
            {
                sqlwhere = " where " + basesqlwhere;
            }
            // The left joins keep trades with no matching asset or ASR code row, leaving their
            // name columns null. hpstr builds the row key string, e.g. "compid=C1&hid=T001".
            SqlStr = " select asstrade.*  "
                + ",assmeans.meansname as assmeans_meansname"
                + ",apcodeb.othername as apcodeb_othername"
                + ",'compid='||asstrade.compid||'&hid='||asstrade.hid as hpstr "
                + " from asstrade "
                + "left join assmeans on assmeans.meansid = asstrade.meansid "
                + " left join apcodeb on apcodeb.otherid = 'ASR' and apcodeb.code = asstrade.codeasr "
                + sqlwhere   ;
        }
        //呼叫確認ToolBar icClick
        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            GetSql();

            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    BaseDataProvider Db;
                    Db = DbSelector.GetDbClass();
                    DataView dv = Db.GetDataView(SqlStr);
                    // With no rows, the grid is bound to null so earlier results disappear along
                    // with the message.
                    if (dv.Count == 0)
                    {
                        btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // A new query always restarts at the first page, whatever page was shown
                        // before.
                        Grid1.CurrentPageIndex = 0;
                        Grid1.DataSource = dv;
                        Grid1.DataBind();
                    }
                    Db.Disconnect();
                    break;
                case iButtonID.ConfirmDel:
                    btn.DeleteAction(Grid1,SqlStr);
                    break;

            }
        }
    }
}
