/*
 * Runs an asset report bounded by three from/to ranges held in text boxes and date pickers. It has
 * no company filter and no drop-down lists. The first request configures the report and toolbar,
 * and toolbar clicks go to the report's query, export and paging actions.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;

namespace Asset
{
	public class MeansRangeReport : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected iReportToolBar btn;
		protected iTextBox hid;
		protected iTextBox endhid;
		protected iTextBox begmeansid;
		protected iTextBox endmeansid;
		protected iSelectDate ddate;
		protected iSelectDate endddate;
		protected iReport iReport1;

		protected void Page_Load(object sender, EventArgs e)
		{
			iReport1.LinkToolBar = btn;

			if (!this.Page.IsPostBack)
			{
				btn.DataSchema = "ass0308";

				AccessRight.SetUserRight(btn);

				iReport1.DataContainer = "InputTable";
				// Three pairs of start and end bounds, comma-separated with a trailing comma.
				// Unlike the other report pages, the condition carries no company id.
				iReport1.QueryCondition = "hid,endhid,begmeansid,endmeansid,ddate,endddate,";
				return;
			}

			return;
		}

		protected void btn_ToolBarClick(object sender, EventArgs e)
		{
			// Button ids not listed in this switch leave the report untouched.
			switch (btn.ButtonID)
			{
				case iButtonID.Query:
					iReport1.QueryAction();
					break;
				case iButtonID.ExportExcel:
					iReport1.ExportAction();
					break;
				case iButtonID.FirstPage:
					iReport1.toFirstPage();
					break;
				case iButtonID.PreviousPage:
					iReport1.toPreviousPage();
					break;
				case iButtonID.NextPage:
					iReport1.toNextPage();
					break;
				case iButtonID.LastPage:
					iReport1.toLastPage();
					break;
				case iButtonID.Run:
					iReport1.toGotoPage(btn.PageIndex);
					break;
			}
		}


	}
}
