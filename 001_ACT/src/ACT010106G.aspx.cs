/*
 * Shows actcourseh rows with their group names in a paged grid, filtered by an optional course id
 * range, an optional group and always the current company. GetSql turns the inputs into the SqlStr
 * query, and the query, delete and page-change handlers each call it first so the grid works on
 * the current filter. The first load fills the group drop-down from actgroup and copies the
 * company into a hidden field.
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
	///		ACT010106G 明細頁
	/// </summary>
	public class ACT010106g : System.Web.UI.Page
	{

		string SqlStr;

		protected sMasterGridToolBar btn;
		protected iTextBox courseid;
		protected iTextBox endcourseid;
		protected iDropDownList groupid;
		protected iHtmlInputHidden compid;
		protected iDataGrid Grid1;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			Grid1.Attributes["bordercolor"] = "#666666";
			if(!Page.IsPostBack)
			{				
				btn.DataSchema = "ACT010106g";
				compid.iValue= Business.Compid; 
				btn.IsDisplay=false;				
				string sql = "select name,groupid from actgroup";
				groupid.DataBind(sql,true,iItemType.ItemIsString,"");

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
			return value == null ? "" : value.Replace("'", "''");
		}

		private void GetSql()
		{
			SqlStr="";
			
			string ss="";

			// Picks one of three range forms: only an end id gives <=, only a start id gives >=,
			// both give between; with neither, no course condition is added.
			if (endcourseid.iValue!="" & courseid.iValue=="") {
				SqlStr=SqlStr+"actcourseh.courseid <= '"+Quote(endcourseid.iValue)+"' and ";
			} else if (endcourseid.iValue=="" & courseid.iValue!="") {
				SqlStr=SqlStr+"actcourseh.courseid >= '"+Quote(courseid.iValue)+"' and ";
			} else if (endcourseid.iValue!="" & courseid.iValue!="") {
				SqlStr=SqlStr+"actcourseh.courseid between '"+Quote(courseid.iValue)+"' and '"+Quote(endcourseid.iValue)+"' and ";
			}
			
			if (groupid.iValue!="") {
				SqlStr=SqlStr+"actcourseh.groupid='"+Quote(groupid.iValue)+"' and ";
			}
			ss="";
			// The company filter reads Business.Compid directly, not the hidden compid field. Its
			// own trailing " and " is cut, and it goes last, so it completes the earlier
			// conditions, which keep theirs: start id C1 and group G give " where
			// actcourseh.courseid >= 'C1' and actcourseh.groupid='G' and actcourseh.compid='X'"
			// for company X.
			ss=ss+"actcourseh.compid='"+Quote(Business.Compid)+"' and ";
			ss=ss.Substring(0,ss.Length-5);
			if (SqlStr!="") {
				SqlStr=" where "+SqlStr+ss;
			} else {
				SqlStr=" where "+ss;
			}
			SqlStr=" select actcourseh.*  ,actgroup.name as actgroup_name,'courseid='||actcourseh.courseid||'&compid='||actcourseh.compid as hpstr  from actcourseh left join actgroup on actgroup.groupid = actcourseh.groupid "+SqlStr;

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
