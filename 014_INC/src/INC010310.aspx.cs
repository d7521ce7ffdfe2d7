/*
 * Report page that drives iReport1 from the toolbar btn. On first load it sets the schema and user
 * rights, tells the report where its inputs live and which fields form the query, and fills
 * defaults. compid comes from Business.Compid, and both dates default to today. Toolbar clicks are
 * passed to the matching report action: query, Excel export, or a page move.
 */
using System;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Utility;
namespace INC
{
	public class INC010310 : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.UI.WebControls.iReportToolBar btn;
		protected Belneren.Web.UI.WebControls.iSelectDate inbegdate;
		protected Belneren.Web.UI.WebControls.iSelectDate inenddate;
		protected Belneren.Web.UI.WebControls.iTextBox inbegcustid;
		protected Belneren.Web.UI.WebControls.iTextBox inendcustid;
		protected Belneren.Web.UI.WebControls.iTextBox inbegordid;
		protected Belneren.Web.UI.WebControls.iTextBox inendordid;
		protected Belneren.Web.UI.WebControls.iTextBox inbegempid;
		protected Belneren.Web.UI.WebControls.iTextBox inendempid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected Belneren.Web.UI.WebControls.iReport iReport1;
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// The link is set on every request, postbacks included, so toolbar paging works after
			// the first load.
			iReport1.LinkToolBar = btn ;
			if (!Page.IsPostBack) 
			{
				btn.DataSchema  = "INC010310";
				AccessRight.SetUserRight(btn) ;          
				iReport1.DataContainer  = "InputTable";
				// The comma-separated names, with a trailing comma, match the IDs of the input
				// controls declared above. compid is listed first even though it is a hidden
				// field.
				iReport1.QueryCondition  = "compid,inbegdate,inenddate,inbegcustid,inendcustid,inbegordid,inendordid,inbegempid,inendempid,";
				compid.iValue  = Business.Compid;
				inbegdate.iValue  = iDateFunctions.Today();
				inenddate.iValue = iDateFunctions.Today();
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
				// Run jumps to the page number held in btn.PageIndex.
				case iButtonID.Run: iReport1.toGotoPage(btn.PageIndex);
					break;
				default:
					break;
			}
		}

     
	}
}
