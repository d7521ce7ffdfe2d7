/*
 * Lists actpa rows with their company's short and long names in a paged grid, filtered by the
 * company picked in a drop-down. GetSql rebuilds the query into SqlStr from the drop-down, and the
 * query, delete and page-change handlers each call it first. The first load fills the drop-down
 * from comp and preselects the current company.
 */
using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
namespace ACT
{
	/// <summary>
	///		ACT010102G 明細頁
	/// </summary>
	public class ACT010102g : System.Web.UI.Page
	{
		protected sMasterGridToolBar btn;
		protected iDropDownList compid;
		protected iDataGrid Grid1;

		/// <summary>
		/// Holds the full select built by GetSql; every handler rebuilds it before use instead of
		/// relying on an earlier request's value.
		/// </summary>
		string SqlStr;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			Grid1.Attributes["bordercolor"] = "#666666";
			if(!Page.IsPostBack)
			{		
				btn.DataSchema = "ACT010102g";
				AccessRight.SetUserRight(btn);
				btn.IsDisplay=false;
				string sql = "select shortname,compid from comp";
				compid.DataBind(sql,true,iItemType.ItemIsString,"");
				compid.iValue=Business.Compid;
			}
		}

		protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{ 
			GetSql();
			Grid1.CurrentPageIndex = e.NewPageIndex;
			Grid1.BindGrid(SqlStr);
		}

		private static string Quote(string value)
		{
			// Doubles single quotes so the value stays inside a SQL string literal, e.g. O'Neil
			// becomes O''Neil; null gives an empty string.
			return value == null ? "" : value.Replace("'", "''");
		}

		private void GetSql()
		{
			SqlStr="";
			
			if (compid.iValue!="") {
				SqlStr=SqlStr+"actpa.compid='"+Quote(compid.iValue)+"' and ";
			}
			if (SqlStr!="") {
				// Each condition ends in " and ", so the last five characters are cut: compid A01
				// gives " where actpa.compid='A01'"; a blank compid adds no where clause, so every
				// actpa row matches.
				SqlStr=" where "+SqlStr.Substring(0,SqlStr.Length-5);
			}


			SqlStr=" select actpa.*  ,comp.shortname as comp_name,comp.longname as comp_longname,'compid='||actpa.compid as hpstr  from actpa  left join comp on actpa.compid = comp.compid "+SqlStr;

		}

		protected void btn_ToolBarClick(object sender, EventArgs e)
		{
			GetSql();
			switch(btn.ButtonID)
			{				
				case iButtonID.Query:		//物件的 查詢選項的按鍵
					BaseDataProvider DB=DbSelector.GetDbClass();					
					DataView Dv=DB.GetDataView(SqlStr);

					if (Dv.Count==0)
					{					 
						btn.MsgBox(iMessage.GetString("No_Data_Found"));
						Grid1.DataSource = null;
						Grid1.DataBind();
					}
					else
					{
						// A new query starts on the grid's first page, not on the page the
						// previous result was showing.
						Grid1.CurrentPageIndex=0;
						
						Grid1.DataSource = Dv;
						Grid1.DataBind();
					}
					DB.Disconnect();
					break;
				case iButtonID.ConfirmDel:		//刪除按鍵
					btn.DeleteAction(Grid1,SqlStr);
					break;
				default:
					break;

			}
		}
	}
}
