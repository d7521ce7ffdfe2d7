/*
 * Hosts a product report whose toolbar buttons drive an iReport control. On first load it sets the
 * schema and user rights, and it names the container and the input controls that make up the query
 * condition. Each button click is routed to the matching report action.
 */
namespace PurchaseOrder
{
	using System;
	using System.Web;
	using System.Web.Security;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.WebControls.WebParts;
	using System.Web.UI.HtmlControls;
	using Belneren.Web.UI;
	using Belneren.Web.UI.WebControls;
	using Belneren.Web.Business;
	using System.Data.SqlClient;
	using Belneren.Web;
	using Belneren.Web.Utility;
	public class ProductReportPage: System.Web.UI.Page 
	{
		protected HtmlForm form1;
		protected iReportToolBar btn;
		protected iSelectDate ddate;
		protected iTextBox endddate;
		protected iTextBox productid;
		protected iTextBox endproductid;
		protected iTextBox custid;
		protected iTextBox endcustid;
		protected iTextBox yymm;
		protected iTextBox endyymm;
		protected iTextBox userid;
		protected iTextBox enduserid;
		protected iTextBox compid;
		protected iReport iReport1;
		protected void Page_Load(object sender, EventArgs e)
		{
			// The report is linked to the toolbar on every request, not just the first.
			iReport1.LinkToolBar = btn;
			if (!Page.IsPostBack)
			{
				btn.DataSchema = "por0303a";
				AccessRight.SetUserRight(btn);
				iReport1.DataContainer = "InputTable";
				// This is a comma-separated list of control IDs, ending in a trailing comma, that
				// matches the input fields declared above.
				iReport1.QueryCondition =  "ddate,endddate,productid,endproductid,custid,endcustid,yymm,endyymm,userid,enduserid,compid,";
			}
		}
		/// <summary>
		/// Only the buttons listed below do anything. Run jumps to the page number held in
		/// btn.PageIndex.
		/// </summary>
		protected void btn_ToolBarClick(object sender, System.EventArgs e)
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
