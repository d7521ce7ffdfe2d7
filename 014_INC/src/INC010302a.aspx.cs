/*
 * Report page that filters by date range, month range, vendor range and the hidden compid field.
 * On the first request it binds the toolbar to its data schema, applies the user's rights and
 * tells the report where the criteria live. Later toolbar clicks are forwarded to query, export or
 * paging on the report.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Belneren.Web.DataAccess;
using INC;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;
using Belneren.Web;
using Npgsql;

namespace INC
{
	public class INC010302a : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected iReportToolBar btn;
		protected iSelectDate ddate;
		protected iSelectDate endddate;
		protected iTextBoxMonth yymm;
		protected iTextBoxMonth endyymm;
		protected iTextBox vendid;
		protected iTextBox endvendid;
		protected iHtmlInputHidden compid;
		protected iReport iReport1;
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Assigned on every request, outside the postback check, so the report has its toolbar
			// when btn_ToolBarClick runs on a postback.
			iReport1.LinkToolBar = btn;
			if (!this.Page.IsPostBack)
			{
				btn.DataSchema="INC010302a";
				AccessRight.SetUserRight(btn);
				iReport1.DataContainer="InputTable";
				// Comma-separated IDs of this page's input controls, with a trailing comma, naming
				// the fields the report reads as query criteria.
				iReport1.QueryCondition="ddate,endddate,yymm,endyymm,vendid,endvendid,compid,";
			}
		}

		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			switch (btn.ButtonID)
			{
				case iButtonID.Query://查詢
					iReport1.QueryAction();
					break;
				case iButtonID.ExportExcel://轉成pdf
					iReport1.ExportAction();
					break;
				case iButtonID.FirstPage://到第一頁
					iReport1.toFirstPage();
					break;
				case iButtonID.PreviousPage://上一頁
					iReport1.toPreviousPage();
					break;
				case iButtonID.NextPage://下一頁
					iReport1.toNextPage();
					break;
				case iButtonID.LastPage://到最後一頁
					iReport1.toLastPage();
					break;
				case iButtonID.Run://到指定頁數
					// Run is the only button that passes a value: the page number typed into the
					// toolbar.
					iReport1.toGotoPage(btn.PageIndex);
					break;			
			}
		}
	}
}
