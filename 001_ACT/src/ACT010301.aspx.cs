/*
 * Report page whose toolbar drives iReport1. The report is linked to the toolbar on every request,
 * and the first load sets the schema, the user rights, the input container, the list of filter
 * fields and the current company. Each toolbar button maps to one report call, and any other
 * button does nothing.
 */
namespace ACT
{
	using System;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using Belneren.Web;
	using Belneren.Web.UI.WebControls;
	using Belneren.Web.UI.HtmlControls;
	using Belneren.Web.DataAccess;
	using Belneren.Web.Business;
	using Belneren.Web.Utility;
	/// <summary>
	///		ACT010301 report
	/// </summary>
	public class ACT010301 : System.Web.UI.Page
	{
		protected HtmlForm form1;
		protected iReportToolBar btn;
		protected iTextBox groupid;
		protected iTextBox endgroupid;
		protected iTextBox courseid;
		protected iTextBox endcourseid;
		protected iHtmlInputHidden compid;
		protected iReport iReport1;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			iReport1.LinkToolBar = btn;
			if(!Page.IsPostBack)
			{
				btn.DataSchema = "ACT010301";
				AccessRight.SetUserRight(btn);

				iReport1.DataContainer = "InputTable";
				// This is a list of filter field names, each followed by a comma, matching the
				// company, group range and course range controls declared above.
				iReport1.QueryCondition="compid,groupid,endgroupid,courseid,endcourseid,";
				compid.iValue = Business.Compid;
			}

		}

		protected void btn_ToolBarClick(object sender, EventArgs e)
		{
			switch(btn.ButtonID)
			{
				case iButtonID.Query:		//query button
					iReport1.QueryAction();
					break;
				case iButtonID.ExportExcel:		//export excel button
					iReport1.ExportAction();
					break;
				case iButtonID.FirstPage:		//first page button
					iReport1.toFirstPage();
					break;
				case iButtonID.PreviousPage:		//Prev page button
					iReport1.toPreviousPage();
					break;
				case iButtonID.NextPage:		//next page button
					iReport1.toNextPage();
					break;
				case iButtonID.LastPage:		//Last page button
					iReport1.toLastPage();
					break;
				case iButtonID.Run:		//Goto page button
					// Jumps to the page number the toolbar holds in PageIndex.
					iReport1.toGotoPage(btn.PageIndex);
					break;
				default:
					break;
			}
		}
	}
}
