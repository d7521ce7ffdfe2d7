/*
 * Lists actprocessh rows in a paged grid, with account code names from apcodeb and employee names
 * from apuser. The rows are filtered by optional hid and ddate ranges, an optional employee and
 * always the current company. GetSql builds the query into SqlStr, and the query, delete and
 * page-change handlers each call it first so they work on the current inputs. The first load fills
 * the employee drop-down from apuser and copies the company into a hidden field.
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
	///		ACT0202G query page
	/// </summary>
	public class ACT0202g : System.Web.UI.Page
	{

		string SqlStr;

		protected sMasterGridToolBar btn;
		protected iTextBox hid;
		protected iTextBox endhid;
		protected iSelectDate ddate;
		protected iSelectDate endddate;
		protected iDropDownList empid;
		protected iHtmlInputHidden compid;
		protected iDataGrid Grid1;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			Grid1.Attributes["bordercolor"] = "#666666";
			if(!Page.IsPostBack)
			{				
				btn.DataSchema = "ACT0202g";
				btn.IsDisplay=false;
				AccessRight.SetUserRight(btn);
				compid.iValue= Business.Compid; 
				string sql = "select uname,userid from apuser ";
				empid.DataBind(sql,true,iItemType.ItemIsString,"");          
			}
		}

		protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{ 
			// SqlStr is rebuilt from the current inputs before the new page index is set and the
			// grid is rebound.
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

			// Each range takes one of three forms: end only gives <=, start only gives >=, both
			// give between, and with neither nothing is added. The ddate range below follows the
			// same rule.
			if (endhid.iValue!="" & hid.iValue=="") {
				SqlStr=SqlStr+"actprocessh.hid <= '"+Quote(endhid.iValue)+"' and ";
			} else if (endhid.iValue=="" & hid.iValue!="") {
				SqlStr=SqlStr+"actprocessh.hid >= '"+Quote(hid.iValue)+"' and ";
			} else if (endhid.iValue!="" & hid.iValue!="") {
				SqlStr=SqlStr+"actprocessh.hid between '"+Quote(hid.iValue)+"' and '"+Quote(endhid.iValue)+"' and ";
			}

			if (endddate.iValue!="" & ddate.iValue=="") {
				SqlStr=SqlStr+"actprocessh.ddate <= '"+Quote(endddate.iValue)+"' and ";
			} else if (endddate.iValue=="" & ddate.iValue!="") {
				SqlStr=SqlStr+"actprocessh.ddate >= '"+Quote(ddate.iValue)+"' and ";
			} else if (endddate.iValue!="" & ddate.iValue!="") {
				SqlStr=SqlStr+"actprocessh.ddate between '"+Quote(ddate.iValue)+"' and '"+Quote(endddate.iValue)+"' and ";
			}
			
			if (empid.iValue!="") {
				SqlStr=SqlStr+"actprocessh.empid='"+Quote(empid.iValue)+"' and ";
			}
			ss="";
			// The company condition loses its trailing " and " and goes last, completing the
			// earlier conditions, which keep theirs. Start hid H1 and employee E give " where
			// actprocessh.hid >= 'H1' and actprocessh.empid='E' and actprocessh.compid='C'" for
			// company C.
			ss=ss+"actprocessh.compid='"+Quote(Business.Compid)+"' and ";
			ss=ss.Substring(0,ss.Length-5);
			if (SqlStr!="") {
				SqlStr=" where "+SqlStr+ss;
			} else {
				SqlStr=" where "+ss;
			}
			// hpstr is a text column such as compid=C&hid=H1, built with the || operator.
			SqlStr=" select actprocessh.*  ,apcodeb.othername as apcodeb_othername,apuser.uname as apuser_uname,'compid='||actprocessh.compid||'&hid='||actprocessh.hid as hpstr  from actprocessh left join apcodeb on apcodeb.code=actprocessh.codeacc and apcodeb.otherid='acc' left join apuser on apuser.userid=actprocessh.empid "+SqlStr;

		}

		protected void btn_ToolBarClick(object sender, EventArgs e)
		{
			GetSql();
			switch(btn.ButtonID)
			{				
				case iButtonID.Query:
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
				case iButtonID.ConfirmDel:
					btn.DeleteAction(Grid1,SqlStr);
					break;
				default:
					break;

			}
		}
	}
}
