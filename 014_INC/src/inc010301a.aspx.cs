/*
 * Report page that drives iReport1 from the toolbar btn. On first load it sets the schema and user
 * rights and lists the eleven input boxes that form the query. Unlike the date-defaulted report
 * pages, it fills in no default values and no company field, so the query uses exactly what the
 * user typed. Toolbar clicks go to the matching report action: query, Excel export or page moves.
 */
using System;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Utility;
namespace INC
{
	public class inc010301a : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.UI.WebControls.iReportToolBar btn;
		protected Belneren.Web.UI.WebControls.iTextBox yymm;
		protected Belneren.Web.UI.WebControls.iTextBox endyymm;
		protected Belneren.Web.UI.WebControls.iTextBox custid;
		protected Belneren.Web.UI.WebControls.iTextBox endcustid;
		protected Belneren.Web.UI.WebControls.iTextBox empid;
		protected Belneren.Web.UI.WebControls.iTextBox endempid;
		protected Belneren.Web.UI.WebControls.iTextBox ddate;
		protected Belneren.Web.UI.WebControls.iTextBox endddate;
		protected Belneren.Web.UI.WebControls.iTextBox ordid;
		protected Belneren.Web.UI.WebControls.iTextBox endordid;
		protected Belneren.Web.UI.WebControls.iTextBox codequo;
		protected Belneren.Web.UI.WebControls.iReport iReport1;
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// The link is set before the postback check so every request, not just the first, has
			// the toolbar attached.
			iReport1.LinkToolBar = btn ;
			if (!Page.IsPostBack) 
			{
				btn.DataSchema  = "inc010301a";
				AccessRight.SetUserRight(btn) ;          
				iReport1.DataContainer  = "InputTable";
				// Each name matches a text box declared above. Begin and end pairs give ranges for
				// month, customer, employee, date and order.
				iReport1.QueryCondition  = "yymm,endyymm,custid,endcustid,empid,endempid,ddate,endddate,ordid,endordid,codequo,";
			}
		}

		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			switch (btn.ButtonID) 
			{
				case iButtonID.Query: iReport1.QueryAction();
					break;
				case iButtonID.ExportExcel: iReport1.ExportAction();
					break;
				case iButtonID.FirstPage: iReport1.toFirstPage();
					break;
				case iButtonID.PreviousPage: iReport1.toPreviousPage();
					break;
				case iButtonID.NextPage: iReport1.toNextPage();
					break;
				case iButtonID.LastPage: iReport1.toLastPage();
					break;
				// Run goes to the page number held in btn.PageIndex.
				case iButtonID.Run: iReport1.toGotoPage(btn.PageIndex);
					break;
				default:
					break;
			}
		}

     
	}
}
