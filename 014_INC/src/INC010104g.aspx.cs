/*
 * Lists incset rows for the current company in Grid1, optionally limited to a hid range taken from
 * the hid and endhid boxes, and joins in each row's apsetidh name. GetSql rebuilds the query into
 * SqlStr from the current box values. Both the Query toolbar button and grid paging call GetSql
 * first, because SqlStr is an instance field and is not kept between requests. ConfirmDel passes
 * the grid and that same query to the toolbar's delete action.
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
	//The class definition of INC010104g.
	public class INC010104g : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.Business.sMasterGridToolBar btn;
		protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
		protected Belneren.Web.UI.WebControls.iTextBox hid;
		protected Belneren.Web.UI.WebControls.iTextBox endhid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected Belneren.Web.UI.WebControls.iTextBox hname;
		private string SqlStr;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Put user code to initialize the page here	
			this.Grid1.Attributes["bordercolor"] = "#666666";
			// The toolbar schema and display flag are set only on first load, while the border
			// colour above is set on every request.
			if (!IsPostBack){
				// Initialize the Iface System ToolBar
				(this.btn).DataSchema = "INC010104g";
				(this.btn).IsDisplay = false;
			}
		}
		
		protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{
			GetSql();
			Grid1.CurrentPageIndex=e.NewPageIndex;
			Grid1.BindGrid(SqlStr);
		}

		private void GetSql(){
			string Qryd="";
			// Either bound may be blank: only endhid gives <=, only hid gives >=, both give
			// between, and neither adds no hid condition. Single quotes in each value are doubled
			// before it goes into the SQL literal.
			if(this.endhid.iValue!="" && this.hid.iValue==""){
				Qryd=Qryd+ "incset.hid <= '" + (this.endhid.iValue ?? "").Replace("'", "''") +"' and ";
			}else if(this.endhid.iValue=="" && this.hid.iValue!=""){
				Qryd=Qryd+ "incset.hid >= '" + (this.hid.iValue ?? "").Replace("'", "''") +"' and ";
			}else if(this.endhid.iValue!="" && this.hid.iValue!=""){
				Qryd=Qryd+ "incset.hid between '"+(this.hid.iValue ?? "").Replace("'", "''")+"' and '"+(this.endhid.iValue ?? "").Replace("'", "''")+"' and ";
			}
			//**************增加特别处理条件****************
			string QStr1;
			QStr1="";
			
			//由Business层对公司过滤
			QStr1=QStr1+"incset.compid='"+ Belneren.Web.Business.Business.Compid +"' and ";
			
			// Drops the trailing " and " (five characters), so "incset.compid='C1' and " becomes
			// "incset.compid='C1'". The company filter is always added, so the string is never too
			// short here.
			QStr1=QStr1.Substring(0,QStr1.Length-5);
			if(Qryd!=""){
				Qryd=" where "+ Qryd + QStr1;
			}else{
				Qryd=" where "+ QStr1;
			}
			//生成查询语句
			SqlStr=" select incset.*  ,apsetidh.name as hname,'hid=' || incset.hid || '&compid=' || incset.compid as hpstr  from incset left join apsetidh on apsetidh.hid = incset.hid " + Qryd;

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
						// Returns to the first page so that a new, possibly shorter result does
						// not open on the page index left over from earlier paging.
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
