/*
 * Lists incoreset rows of type pa for the current company in Grid1, optionally limited to a hid
 * range from the hid and endhid boxes. GetSql rebuilds SqlStr from the current box values, and
 * both the Query button and grid paging call it first because the field is not kept between
 * requests. Query binds the result, or shows a message and clears the grid when nothing matches.
 * ConfirmDel passes the grid and that same query to the toolbar's delete action.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Belneren.Web;
using Belneren.Web.UI;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;

namespace INC
{
	//The class definition of INC010107g.
	public class INC010107g : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.Business.sMasterGridToolBar btn;
		protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected Belneren.Web.UI.WebControls.iTextBox hid;
		protected Belneren.Web.UI.WebControls.iTextBox endhid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden type;
		protected Belneren.Web.UI.WebControls.iTextBox name;
		private string SqlStr;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Put user code to initialize the page here	
			this.Grid1.Attributes["bordercolor"] = "#666666";
			if (!IsPostBack){
				// Initialize the Iface System ToolBar
				(this.btn).DataSchema = "INC010107g";
				(this.btn).IsDisplay = false;
			}
		}
		
		protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{
			// A paging postback starts with an empty SqlStr, so the query is rebuilt from the
			// boxes as they now stand before the new page is bound.
			GetSql();
			Grid1.CurrentPageIndex=e.NewPageIndex;
			Grid1.BindGrid(SqlStr);
		}

		private void GetSql(){
			string Qryd="";
			// For example, hid A01 with endhid A09 gives "incoreset.hid between 'A01' and 'A09'
			// and ". A single bound gives >= or <=, and two blanks add no hid condition.
			if(this.endhid.iValue!="" && this.hid.iValue==""){
				Qryd=Qryd+ "incoreset.hid <= '" + (this.endhid.iValue ?? "").Replace("'", "''") +"' and ";
			}else if(this.endhid.iValue=="" && this.hid.iValue!=""){
				Qryd=Qryd+ "incoreset.hid >= '" + (this.hid.iValue ?? "").Replace("'", "''") +"' and ";
			}else if(this.endhid.iValue!="" && this.hid.iValue!=""){
				Qryd=Qryd+ "incoreset.hid between '"+(this.hid.iValue ?? "").Replace("'", "''")+"' and '"+(this.endhid.iValue ?? "").Replace("'", "''")+"' and ";
			}
			//**************增加特别处理条件****************
			string QStr1;
			QStr1="";
			
			//由Business层对公司过滤
			QStr1=QStr1+"incoreset.compid='"+ Belneren.Web.Business.Business.Compid +"' and ";
			//*********************增加code值过滤*********
			QStr1=QStr1+"incoreset.type='pa' and ";
			
			// Drops the trailing " and " left by the last fixed condition. The company and type
			// filters are always present, so the cut never goes past the start of the string.
			QStr1=QStr1.Substring(0,QStr1.Length-5);
			if(Qryd!=""){
				Qryd=" where "+ Qryd + QStr1;
			}else{
				Qryd=" where "+ QStr1;
			}
			//生成查询语句
			SqlStr=" select incoreset.*  ,'compid=' || incoreset.compid || '&hid=' || incoreset.hid || '&type=' || incoreset.type as hpstr  from incoreset " + Qryd;

		}

		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			GetSql();
			switch ((this.btn).ButtonID){
				case Belneren.Web.iButtonID.Query:
					BaseDataProvider dbProvider=DbSelector.GetDbClass();
					DataView dv=dbProvider.GetDataView(SqlStr);
					if(dv.Count==0){
						(this.btn).MsgBox(iMessage.GetString("No_Data_Found"));
						Grid1.DataSource=null;
						Grid1.DataBind();
					}else{
						// Resets to the first page so that a shorter new result does not open on a
						// page index left over from earlier paging.
						Grid1.CurrentPageIndex=0;
						Grid1.DataSource=dv;
						Grid1.DataBind();
					}
					dbProvider.Disconnect();
					break;
					//*************加入删除的动作*******************
				case Belneren.Web.iButtonID.ConfirmDel:
					(this.btn).DeleteAction(Grid1,SqlStr);
					break;

			}
		}
	}
}
