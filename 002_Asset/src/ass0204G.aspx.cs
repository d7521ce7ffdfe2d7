/*
 * Searches assmeanstrn records for the current company and lists them in the paging grid Grid1
 * through the btn grid toolbar. GetSql turns the filter inputs into a WHERE clause and stores the
 * full query in SqlStr. SqlStr is an instance field of a page object that is created anew for each
 * request, so btn_ToolBarClick and Grid1_PageIndexChanged both call GetSql first. Query binds the
 * result from page 0 or reports that nothing was found; ConfirmDel hands the grid and query to
 * btn.DeleteAction; a page change rebinds the same query at the new index.
 */
#region 頁首宣告

using System;
using System.Data;
using System.Web;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.UI;

using Belneren.Web;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

#endregion

namespace Asset
{
    /// <summary>
    /// 目的功能︰次領用資料維護作業(查詢  )
    /// 程式檔名︰ASS/PAGES/TRN/ass0204g
    /// </summary>
	public class MeansTransactionQueryPage : System.Web.UI.Page
	{ 
		#region 自行定義

		/// <summary>SQL字串存放</summary>
		private string SqlStr;
        		#endregion
		#region 自動產生，異動時，請注意

        protected Belneren.Web.Business.sMasterGridToolBar btn;
		protected Belneren.Web.UI.WebControls.iTextBox HidFrom;
		protected Belneren.Web.UI.WebControls.iTextBox endhid; 
		protected Belneren.Web.UI.WebControls.iTextBox meansid;
		protected Belneren.Web.UI.WebControls.iTextBox endmeansid; 
		protected Belneren.Web.UI.WebControls.iSelectDate ddate;
		protected Belneren.Web.UI.WebControls.iSelectDate endddate; 
		protected Belneren.Web.UI.WebControls.iDropDownInput empid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid; 
		protected Belneren.Web.UI.WebControls.iDataGrid Grid1;

		#endregion

		/// <summary>
		/// Page_Load事件
		/// </summary>
		/// <param name="sender">事件發出者</param>
		/// <param name="e">事件參數</param>
		protected void Page_Load(object sender, System.EventArgs e)
		{
			Grid1.Attributes["bordercolor"] = "#666666";

			//第一次讀取網頁
			if (!this.IsPostBack)
			{
				//資料表名(學員要自行修改此處)
				btn.DataSchema="ass0204g"; 
				//設定工具列預設按鈕
				btn.IsDisplay=false;
				// GetSql reads Business.Compid directly rather than this hidden field.
				compid.iValue=Belneren.Web.Business.Business.Compid;
			}//if(!this.IsPostBack)
		}//Page_Load

		/// <summary>
		/// 換頁時
		/// </summary>
		/// <param name="sender">事件發出者(學員一定要自行修改)</param>
		/// <param name="e">事件參數</param>
		protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{
            // SqlStr starts out null on every request, so it is rebuilt from the current filter
            // inputs before paging.
            GetSql();

			// The index is set before BindGrid so that the requested page is the one rendered.
			Grid1.CurrentPageIndex= e.NewPageIndex;
			Grid1.BindGrid(SqlStr);
		}

        /// <summary>
        /// 將字串值中的單引號加倍，以便放入SQL字串常值
        /// </summary>
        /// <param name="value">欄位值</param>
        /// <returns>可放入SQL的字串</returns>
        private static string SqlValue(string value)
        {
            // Example: a'b becomes a''b; null is returned unchanged.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// 設定SQL語法
        /// </summary>
        private void GetSql()
        {
            // Each From/To pair adds at most one condition, and every condition ends in " and ".
            // Example: HidFrom A1 with endhid empty adds assmeanstrn.hid >= 'A1' and ; both filled
            // adds a between; both empty adds nothing.
            string sql = "";
            string where;
            //start 主要條件(非必要，依程式需求自行增減)
            if (endhid.iValue != "" && HidFrom.iValue == "")
                sql += "assmeanstrn.hid <= '" + SqlValue(endhid.iValue) + "' and ";
            else if (endhid.iValue == "" && HidFrom.iValue != "")
                sql += "assmeanstrn.hid >= '" + SqlValue(HidFrom.iValue) + "' and ";
            else if (endhid.iValue != "" && HidFrom.iValue != "")
                sql += "assmeanstrn.hid between '" + SqlValue(HidFrom.iValue) + "' and '" + SqlValue(endhid.iValue) + "' and ";

            // The meansid and date ranges follow the same three cases as the hid range above.
            if (endmeansid.iValue != "" && meansid.iValue == "")
                sql += "assmeanstrn.meansid <= '" + SqlValue(endmeansid.iValue) + "' and ";
            else if (endmeansid.iValue == "" && meansid.iValue != "")
                sql += "assmeanstrn.meansid >= '" + SqlValue(meansid.iValue) + "' and ";
            else if (endmeansid.iValue != "" && meansid.iValue != "")
                sql += "assmeanstrn.meansid between '" + SqlValue(meansid.iValue) + "' and '" + SqlValue(endmeansid.iValue) + "' and ";

            // Dates are compared as quoted strings, in whatever text form ddate and endddate hold.
            if (endddate.iValue != "" && ddate.iValue == "")
                sql += "assmeanstrn.ddate <='" + SqlValue(endddate.iValue) + "' and ";
            else if (endddate.iValue == "" && ddate.iValue != "")
                sql += "assmeanstrn.ddate >= '" + SqlValue(ddate.iValue) + "' and ";
            else if (endddate.iValue != "" && ddate.iValue != "")
                sql += "assmeanstrn.ddate between '" + SqlValue(ddate.iValue) + "' and '" + SqlValue(endddate.iValue) + "' and ";

            // The employee filter is an exact match and is applied only when empid is not empty.
            if (empid.iValue != "")
                sql += "assmeanstrn.empid='" + SqlValue(empid.iValue) + "' and ";

            //start Refine
            where = "";
            
            where += "assmeanstrn.compid='" + SqlValue(Belneren.Web.Business.Business.Compid) + "' and ";
            //end Refine

            where = where.Substring(0, where.Length - 5);
            // where always holds the compid condition with its trailing " and " cut off (5
            // characters), so both branches end with it. For example, only an empid of E1 with
            // company C gives  where assmeanstrn.empid='E1' and assmeanstrn.compid='C'.
            if (sql != "")
                sql = " where " + sql + where;
            else
                sql = " where " + where;

            // hpstr builds a query-string fragment for each row, such as compid=C&hid=H1. The left
            // joins keep transactions whose means or user has no match, giving null names for
            // them.
            SqlStr = " select assmeanstrn.*  ,assmeans.meansname as assmeans_meansname,apuser.uname as apuser_uname,'compid='||assmeanstrn.compid||'&hid='||assmeanstrn.hid as hpstr  from assmeanstrn left join assmeans on assmeans.meansid=assmeanstrn.meansid left join apuser on apuser.userid=assmeanstrn.empid " + sql;
        }//GetSql

		/// <summary>
		/// 主檔工具列事件
		/// </summary>
		/// <param name="sender">事件發出者(學員一定要自行修改)</param>
        /// <param name="e">事件參數</param>
        protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
            // The query is built for every toolbar button, though only Query and ConfirmDel use
            // it.
            GetSql();
            
			switch (btn.ButtonID)
			{
                case iButtonID.Query://查詢
					BaseDataProvider MyData=null;
					MyData=DbSelector.GetDbClass();
					DataView MyDataView=MyData.GetDataView(SqlStr);
					// An empty result shows the No_Data_Found message and clears the grid by
					// binding null.
					if(MyDataView.Count==0)//表示沒有資料
					{
						//顯示"查無資料"
						btn.MsgBox(iMessage.GetString("No_Data_Found"));
						Grid1.DataSource=null;
						Grid1.DataBind();
					}//if 沒有資料
					else//有資料
					{
						//以下兩行是換頁用
						Grid1.CurrentPageIndex=0;//將DataGrid點到第一頁
						// Going back to page 0 keeps an old page index from pointing past the last
						// page of the new result.
						Grid1.DataSource=MyDataView;
						Grid1.DataBind();
					}//有資料
					MyData.Disconnect();
					break;
                case iButtonID.ConfirmDel://刪除(學員可視作業需求自行修改此處)
					// DeleteAction receives both the grid and the current query text.
					btn.DeleteAction(this.Grid1,SqlStr);	
					break;
			}//switch
		}//btn_ToolBarClick
	}//end class
}//end namespace
