/*
 * Backs an asset report page filtered by class, an id range, a name, a date range and the company
 * id. The first GET links the report to the toolbar, applies user rights, names the
 * query-condition controls and fills the class list from assclassh. Toolbar clicks map to query,
 * export and paging calls on iReport1.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.UI.WebControls;

	namespace Asset
	{
		public class ass0306 : System.Web.UI.Page
		{
			protected HtmlForm form1;
			protected iReportToolBar btn;
			protected iDropDownList inclasshid;
			protected iTextBox inmeansid;
			protected iTextBox endinmeansid;
			protected iTextBox inmeansname;
			protected iSelectDate indate;
			protected iSelectDate endindate;
			protected iHtmlInputHidden compid;
			protected iReport iReport1;

			protected void Page_Load(object sender, EventArgs e)
			{
				iReport1.LinkToolBar = btn;
				if (!Page.IsPostBack)
				{
					btn.DataSchema = "ass0306";
					AccessRight.SetUserRight(btn);			
					iReport1.DataContainer = "InputTable"; 
					// Ids of the filter controls, comma-separated with a trailing comma; compid is
					// set on the next line from Business.Compid.
					iReport1.QueryCondition = "compid,inclasshid,inmeansid,endinmeansid,inmeansname,indate,endindate,";
					compid.iValue = Belneren.Web.Business.Business.Compid;

					string sql = "select classhname,classhid from assclassh";
					inclasshid.DataBind(sql,true,iItemType.ItemIsString,"0");
				}
			}

			/// <summary>
			/// Button ids not listed do nothing; Run goes to the page number in btn.PageIndex.
			/// </summary>
			protected void btn_ToolBarClick(object sender, EventArgs e)
			{
				switch(btn.ButtonID)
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
