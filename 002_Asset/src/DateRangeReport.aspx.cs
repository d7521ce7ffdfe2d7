/*
 * Runs a date-range asset report. On the first request it configures the report and toolbar and
 * stores the current company id in a hidden field. Every toolbar click is passed to the report's
 * query, export or paging action.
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
	public class DateRangeReport : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected iReportToolBar btn;
		protected iSelectDate inddate;
		protected iSelectDate endinddate;
		protected iHtmlInputHidden compid;
		protected iReport iReport1;

		protected void Page_Load(object sender, EventArgs e)
		{
			// Linked on every request, not only the first, so postbacks reach a report that is
			// still tied to its toolbar.
			iReport1.LinkToolBar = btn;

			if (!this.Page.IsPostBack)
			{
				btn.DataSchema = "ass0403";

				AccessRight.SetUserRight(btn);

				iReport1.DataContainer = "InputTable";
				// Two date bounds plus the company id, comma-separated with a trailing comma,
				// matching this page's fields.
				iReport1.QueryCondition = "inddate,endinddate,compid,";
				compid.iValue = Belneren.Web.Business.Business.Compid;
				return;
			}

			return;
		}

		protected void btn_ToolBarClick(object sender, EventArgs e)
		{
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
