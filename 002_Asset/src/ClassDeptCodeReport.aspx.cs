/*
 * Serves a filterable asset report page. On the first request it sets up the report and toolbar,
 * puts the current company id into a hidden field and fills five drop-down filters from the
 * database. The three class lists cascade: the middle list is filtered by the top value, and the
 * lower list by both. The two change handlers rebuild the dependent lists in that same order.
 * Toolbar clicks go to the report's query, export and paging actions.
 */
using System;
using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;

namespace Asset
{
	public class ClassDeptCodeReport : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected iReportToolBar btn;
		protected System.Web.UI.ScriptManager ScriptManager1;
		protected iDropDownList inclasshid;
		protected System.Web.UI.UpdatePanel UpdatePanel1;
		protected iDropDownList inclassmid;
		protected System.Web.UI.UpdatePanel UpdatePanel2;
		protected iDropDownList inclassbid;
		protected iDropDownList deptid;
		protected iDropDownList codeasc;
		protected iTextBox begmeansid;
		protected iTextBox endmeansid;
		protected iHtmlInputHidden compid;
		protected iReport iReport1;

		protected void Page_Load(object sender, EventArgs e)
		{
			// Assigned on every request, outside the first-load check, so the report stays linked
			// to the toolbar on postbacks as well.
			iReport1.LinkToolBar = btn;

			if (!this.Page.IsPostBack)
			{
				btn.DataSchema = "ass0301";

				AccessRight.SetUserRight(btn);

				iReport1.DataContainer = "InputTable";
				// Comma-separated with a trailing comma. The names match this page's filter
				// fields, including the hidden company id set just below.
				iReport1.QueryCondition = "compid,inclasshid,inclassmid,inclassbid,deptid,codeasc,begmeansid,endmeansid,";
				compid.iValue = Belneren.Web.Business.Business.Compid;

				string sql = "select classhname,classhid from assclassh";
				inclasshid.DataBind(sql, true, iItemType.ItemIsString, "0");
				// Reads the top list's value right after binding it, so the middle list starts out
				// filtered by whatever the top list now holds. The lower list then uses both
				// values, which is why this binding order must hold.
				sql = "select classmname,classmid from assclassm where classhid = '" + QuoteSql(inclasshid.iValue) + "'";
				inclassmid.DataBind(sql, true, iItemType.ItemIsString, "0");
				sql = "select classbname,classbid from assclassb where classhid = '" + QuoteSql(inclasshid.iValue) + "' and classmid = '" + QuoteSql(inclassmid.iValue) + "'";
				inclassbid.DataBind(sql, true, iItemType.ItemIsString, "0");
				sql = "select name,deptid from dept";
				deptid.DataBind(sql, true, iItemType.ItemIsString, "0");
				sql = "select othername,code from apcodeb where otherid='ASC'";
				codeasc.DataBind(sql, true, iItemType.ItemIsString, "0");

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
					// Jumps to the page number held by the toolbar. Any button id not listed in
					// this switch does nothing.
					iReport1.toGotoPage(btn.PageIndex);
					break;
			}
		}
		protected void inclasshid_SelectedIndexChanged(object sender, EventArgs e)
		{
			string sql = "select classmname,classmid from assclassm where classhid = '" + QuoteSql(inclasshid.iValue) + "'";
			inclassmid.DataBind(sql, true, iItemType.ItemIsString, "0");
			sql = "select classbname,classbid from assclassb where classhid = '" + QuoteSql(inclasshid.iValue) + "' and classmid = '" + QuoteSql(inclassmid.iValue) + "'";
			inclassbid.DataBind(sql, true, iItemType.ItemIsString, "0");
		}
		protected void inclassmid_SelectedIndexChanged(object sender, EventArgs e)
		{
			string sql = "select classbname,classbid from assclassb where classhid = '" + QuoteSql(inclasshid.iValue) + "' and classmid = '" + QuoteSql(inclassmid.iValue) + "'";
			inclassbid.DataBind(sql, true, iItemType.ItemIsString, "0");
		}

		/// <summary>
		/// Doubles each single quote so the value can sit inside a quoted SQL literal; for example,
		/// O'Neil becomes O''Neil. A null value becomes an empty string.
		/// </summary>
		private static string QuoteSql(string value)
		{
			return value == null ? string.Empty : value.Replace("'", "''");
		}
	}
}
