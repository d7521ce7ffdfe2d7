/*
 * Lists export header records from porexporth for the current company in a paged grid, filtered by
 * an optional date range, customer and user. GetSql writes the SELECT statement into the SqlStr
 * field. Both the paging handler and the toolbar handler call GetSql before using the statement,
 * since the field starts empty on every request. The Query button binds the result, and the delete
 * confirmation hands the grid and statement to the toolbar.
 */
namespace PurchaseOrder
{
	using System;
	using Belneren.Web.DataAccess;
	using Belneren.Web;
	using Belneren.Web.Business;
	using Belneren.Web.UI.WebControls;
	using Belneren.Web.UI.HtmlControls;
	using Belneren.Web.UI;
	using Belneren.Web.Utility;
	public class ExportHeaderQueryPage: System.Web.UI.Page
	{
		#region '產生之Function(WebFormManager)'
		string SqlStr;
		protected sMasterGridToolBar btn;
		protected iSelectDate ddate;
		protected iSelectDate endddate;
		protected iDropDownInput custid;
		protected iDropDownInput userid;
		protected iHtmlInputHidden compid;
		protected iDataGrid Grid1;
		#region 'LoadPage'
		protected void Page_Load(object sender, System.EventArgs e)
		{
			Grid1.Attributes["bordercolor"]				    = "#666666";
			if (!IsPostBack)
			{
				// This runs only on the first request: the dropdowns reuse the toolbar's schema,
				// so it is assigned before them.
				btn.DataSchema = "por0203g";
				compid.iValue              = Business.Compid;
				btn.IsDisplay = false;
				custid.DataSchema          = btn.DataSchema;
				custid.FieldID             = "custid";
				userid.DataSchema          = btn.DataSchema;
				userid.FieldID             = "userid";
			}
		}
		#endregion
		#region 'Grid1_PageIndexChanged'
		protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{
			GetSql();	    	    
			Grid1.CurrentPageIndex = e.NewPageIndex;
			Grid1.BindGrid(SqlStr);
		}
		#endregion
		#region 'SqlEscape'
		private static string SqlEscape(string value)
		{
			// Turns each ' into '' so the value cannot close its surrounding SQL literal. A null
			// value passes through unchanged.
			return value == null ? value : value.Replace("'", "''");
		}
		#endregion
		#region 'GetSql'
		private void GetSql()
		{   
			string mCond = ""; string tCond;
				  // Only one of these three branches can match, so at most one date condition is
				  // added. For example, a start of 2020/01/01 with no end gives porexporth.ddate
				  // >= '2020/01/01' and.
				  if (endddate.iValue != "" && ddate.iValue == "")
				  {
					mCond = mCond + "porexporth.ddate <= '" + SqlEscape(endddate.iValue) + "' and ";
				  }
				  else if (endddate.iValue == "" && ddate.iValue != "")
				  {
					mCond = mCond + "porexporth.ddate >= '" + SqlEscape(ddate.iValue) + "' and ";
				  }
				  else if (endddate.iValue != "" && ddate.iValue != "")
				  {
					mCond = mCond + "porexporth.ddate between '" + SqlEscape(ddate.iValue) + "' and '" + SqlEscape(endddate.iValue) + "' and ";
				  }
				  // The customer and user filters are added only when the field is not empty, each
				  // with its own trailing " and ".
				  if (custid.iValue != "")
				  {
					mCond = mCond + "porexporth.custid='" + SqlEscape(custid.iValue) + "' and ";
				  }
				  if (userid.iValue != "")
				  {
					mCond = mCond + "porexporth.userid='" + SqlEscape(userid.iValue) + "' and ";
				  }
				  tCond = "";
				  tCond = tCond + "porexporth.compid='" + SqlEscape(Business.Compid) + "' and ";
				  // Trims the five characters " and " from the end, leaving the company condition
				  // as the last term of the WHERE clause.
				  tCond = tCond.Substring(0,(tCond.Length-5));
				  // The WHERE clause always contains the company condition, with any user filters
				  // placed before it.
				  if (mCond != "")
				  {
					  mCond = " where " + mCond + tCond;
				  }
				  else
				  {
					  mCond = " where " + tCond;
				  }
				  // The customer join matches on custid only. The hpstr column concatenates compid
				  // and hid into a compid=...&hid=... text.
				  SqlStr = " select porexporth.*  ,cust.shortname as cust_shortname,'compid='||porexporth.compid||'&hid='||porexporth.hid as hpstr  from porexporth left join cust on cust.custid = porexporth.custid " + mCond;			
		}
		#endregion
		#region 'btn_ToolBarClick'
		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
	    		GetSql();
		        switch (btn.ButtonID)
		        {
		            case iButtonID.Query:
			    		BaseDataProvider Database = DbSelector.GetDbClass();
			    		System.Data.DataView view1 = Database.GetDataView(SqlStr);
			    		if (view1.Count == 0)
			    		{
							btn.MsgBox(iMessage.GetString("No_Data_Found"));
				    		Grid1.DataSource = null;
				    		Grid1.DataBind();
			    		}
			    		else
			    		{
							// Resets the grid to page 0 so that a new query never opens on a page
							// index left over from an earlier result.
							Grid1.CurrentPageIndex = 0;
				    		Grid1.DataSource = view1;
				    		Grid1.DataBind();
			    		}
			    		Database.Disconnect();
				    	break;
				    case iButtonID.ConfirmDel:
						btn.DeleteAction(Grid1, SqlStr);
				    	break;
		        }
		}
		#endregion
		#endregion
	}
}
