/*
 * Customer and order report page that links the iReport control to the toolbar on every request.
 * On first load it sets the schema, the user rights and the input container. It also lists the
 * control IDs sent with a query. Toolbar clicks go to the matching query, export or paging action.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Belneren.Web;
using Belneren.Web.UI;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;
using Belneren.Web.Utility;

namespace INC
{
	//The class definition of INC010306.
	public class INC010306 : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.UI.WebControls.iReportToolBar btn;
		protected Belneren.Web.UI.WebControls.iTextBox begcustid;
		protected Belneren.Web.UI.WebControls.iTextBox endcustid;
		protected Belneren.Web.UI.WebControls.iTextBox begordid;
		protected Belneren.Web.UI.WebControls.iTextBox endordid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected iReport iReport1;
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Put user code to initialize the page here
			iReport1.LinkToolBar=this.btn;
			// Runs only on first load. QueryCondition sends compid and the customer and order
			// from/to ranges.
			if(!IsPostBack){
				//初始化处理触发按钮
				(this.btn).DataSchema="INC010306";
				AccessRight.SetUserRight(this.btn);
				//初始化数据容器
				iReport1.DataContainer="InputTable";
				//把需要提交后台处理的控件ID放到查询条件表达式内
				iReport1.QueryCondition = "compid,begcustid,endcustid,begordid,endordid,";
			}

		}

		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			switch((this.btn).ButtonID){
				case Belneren.Web.iButtonID.Query:
					iReport1.QueryAction();
					break;
				case Belneren.Web.iButtonID.ExportExcel:
					iReport1.ExportAction();
					break;
				case Belneren.Web.iButtonID.FirstPage:
					iReport1.toFirstPage();
					break;
				case Belneren.Web.iButtonID.PreviousPage:
					iReport1.toPreviousPage();
					break;
				case Belneren.Web.iButtonID.NextPage:
					iReport1.toNextPage();
					break;
				case Belneren.Web.iButtonID.LastPage:
					iReport1.toLastPage();
					break;
				case Belneren.Web.iButtonID.Run:
					// Run jumps to the toolbar's PageIndex, while the other paging buttons move
					// relative to the current page.
					iReport1.toGotoPage(this.btn.PageIndex);
					break;
			}
		}
	}
}
