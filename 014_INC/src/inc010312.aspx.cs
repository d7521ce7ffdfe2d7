/*
 * Report page filtered by an end month and a customer range, plus the hidden codequo and compid
 * fields. On the first request it binds the toolbar to the inc010312 schema, applies user rights
 * and points the report at its criteria. It also presets the end month. Toolbar clicks on later
 * postbacks drive query, export and paging on the report.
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
using Belneren.Web.Utility;
using Belneren.Web.Business;
using Belneren.Web;
using Npgsql;

namespace INC
{
	public class inc010312 : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected iReportToolBar btn;
		protected iTextBoxMonth endyymm;
		protected iTextBox custid;
		protected iTextBox endcustid;
		protected iHtmlInputHidden codequo;
		protected iHtmlInputHidden compid;
		protected iReport iReport1;
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Set on every request so the toolbar link exists when btn_ToolBarClick handles a
			// postback.
			iReport1.LinkToolBar = btn;
			if (!this.Page.IsPostBack)
			{
				btn.DataSchema="inc010312";
				AccessRight.SetUserRight(btn);
				iReport1.DataContainer="InputTable";
				// The report reads these five control IDs as its criteria. The hidden codequo and
				// compid values are sent along with the visible fields.
				iReport1.QueryCondition="endyymm,custid,endcustid,codequo,compid,";
				// Defaults to the current month in the CN region. Because this only happens on the
				// first request, a month the user changes is not overwritten on postback.
				endyymm.iValue =iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region);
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
					// PageIndex is the page number entered on the toolbar. The other buttons take
					// no argument.
					iReport1.toGotoPage(btn.PageIndex);
					break;			
			}
		}
	}
}
