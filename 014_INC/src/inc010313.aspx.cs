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
using Belneren.Web.Utility;
using Belneren.Web.Business;


namespace INC
{
	//The class definition of inc010313.
	public class inc010313 : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.UI.WebControls.iReportToolBar btn;
		protected Belneren.Web.UI.WebControls.iTextBoxMonth endyymm;
		protected Belneren.Web.UI.WebControls.iTextBox vendid;
		protected Belneren.Web.UI.WebControls.iTextBox endvendid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected iReport iReport1;
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Put user code to initialize the page here
			iReport1.LinkToolBar=this.btn;
			// Runs on the first request only. LinkToolBar above is set on every request.
			if(!IsPostBack){
				//初始化处理触发按钮
				(this.btn).DataSchema="inc010313";
				// QueryCondition lists control IDs with a trailing comma after each. There is only
				// an end month and no start month.
				AccessRight.SetUserRight(this.btn);
				//初始化数据容器
				iReport1.DataContainer="InputTable";
				//把需要提交后台处理的控件ID放到查询条件表达式内
				iReport1.QueryCondition = "compid,endyymm,vendid,endvendid,";
				// Defaults are set on first load only, so later postbacks keep what the user
				// typed. endyymm starts at the current month, in its CN_Region form.
				compid.iValue=Business.Compid;
				endyymm.iValue=iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region);
			}
		}

		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			// Each toolbar button maps to one report call. Any other button does nothing.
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
					iReport1.toGotoPage(this.btn.PageIndex);
					break;
			}
	
		}
	}
}
