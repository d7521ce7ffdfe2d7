/*
 * Drives an asset purchase report page filtered by class, department and a purchase date range.
 * The first request sets up the report and toolbar, puts the current company id into a hidden
 * field and fills four drop-down filters. Three of these cascade: the middle class list depends on
 * the top value, and the lower list on both. The two change handlers refill the dependent lists in
 * that same order, and toolbar clicks map onto the report's query, export and paging calls.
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
	public class ClassDeptPurchaseReport : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected iReportToolBar btn;
		protected System.Web.UI.ScriptManager ScriptManager1;
		protected iDropDownList inclasshid;
		protected System.Web.UI.UpdatePanel UpdatePanel2;
		protected iDropDownList inclassmid;
		protected System.Web.UI.UpdatePanel UpdatePanel1;
		protected iDropDownList inclassbid;
		protected iDropDownList indeptid;
		protected iSelectDate inpurchasedate;
		protected iSelectDate endinpurchasedate;
		protected iHtmlInputHidden compid;
		protected iReport iReport1;

		protected void Page_Load(object sender, EventArgs e)
		{
			iReport1.LinkToolBar = btn;

			if (!this.Page.IsPostBack)
			{
				btn.DataSchema = "ass0303";

				AccessRight.SetUserRight(btn);

				iReport1.DataContainer = "InputTable";
				// Uses the same names as this page's filter fields, comma-separated with a
				// trailing comma. Here the two purchase date bounds and the company id are
				// included.
				iReport1.QueryCondition = "inclasshid,inclassmid,inclassbid,indeptid,inpurchasedate,endinpurchasedate,compid,";
				compid.iValue = Belneren.Web.Business.Business.Compid;

				string sql = "select classhname,classhid from assclassh";
				inclasshid.DataBind(sql, true, iItemType.ItemIsString, "0");
				sql = "select classmname,classmid from assclassm where classhid = '" + QuoteSql(inclasshid.iValue) + "'";
				inclassmid.DataBind(sql, true, iItemType.ItemIsString, "0");
				sql = "select classbname,classbid from assclassb where classhid = '" + QuoteSql(inclasshid.iValue) + "' and classmid = '" + QuoteSql(inclassmid.iValue) + "'";
				inclassbid.DataBind(sql, true, iItemType.ItemIsString, "0");
				// Unlike the class lists, departments come back sorted by their id.
				sql = "select name,deptid from dept order by deptid";
				indeptid.DataBind(sql, true, iItemType.ItemIsString, "0");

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
					// Jumps to the page number held by the toolbar. Button ids not handled here
					// are ignored.
					iReport1.toGotoPage(btn.PageIndex);
					break;
			}
		}
		protected void inclasshid_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Refills the middle list first, then the lower list, because the lower query reads
			// the middle list's value after it has been refilled.
			string sql = "select classmname,classmid from assclassm where classhid = '" + QuoteSql(inclasshid.iValue) + "'";
			inclassmid.DataBind(sql, true, iItemType.ItemIsString, "0");
			sql = "select classbname,classbid from assclassb where classhid = '" + QuoteSql(inclasshid.iValue) + "' and classmid = '" + QuoteSql(inclassmid.iValue) + "'";
			inclassbid.DataBind(sql, true, iItemType.ItemIsString, "0");
		}
		protected void inclassmid_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Only the lower list depends on the middle selection, so the top and middle lists
			// keep their current items.
			string sql = "select classbname,classbid from assclassb where classhid = '" + QuoteSql(inclasshid.iValue) + "' and classmid = '" + QuoteSql(inclassmid.iValue) + "'";
			inclassbid.DataBind(sql, true, iItemType.ItemIsString, "0");
		}

		private static string QuoteSql(string value)
		{
			return value == null ? string.Empty : value.Replace("'", "''");
		}
	}
}
