/*
 * Backs an asset report page with three linked class drop-downs, department and code lists, an id
 * range and a hidden company id. The first GET wires the report to the toolbar, applies user
 * rights, names the query-condition controls and fills every list. The class lists cascade, each
 * filtered by the values of the lists above it. Toolbar clicks become query, export or paging
 * calls on iReport1, and the change handlers rebind the lower class lists.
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
		public class ass0309 : System.Web.UI.Page
		{
			protected HtmlForm form1;
			protected iReportToolBar btn;
			protected ScriptManager ScriptManager1;
			protected iDropDownList classhid;
			protected UpdatePanel UpdatePanel1;
			protected iDropDownList classmid;
			protected UpdatePanel UpdatePanel2;
			protected iDropDownList classbid;
			protected iDropDownList deptid;
			protected iDropDownList codeasc;
			protected iTextBox meansid;
			protected iTextBox endmeansid;
			protected iHtmlInputHidden compid;
			protected iReport iReport1;

			/// <summary>
			/// Doubles single quotes so a value fits inside a quoted SQL literal, turning a'b into
			/// a''b; null stays null.
			/// </summary>
			private static string SqlText(string value)
			{
				return value == null ? null : value.Replace("'", "''");
			}

			protected void Page_Load(object sender, EventArgs e)
			{
				iReport1.LinkToolBar = btn;
				if (!Page.IsPostBack)
				{
					btn.DataSchema = "ass0309";
					AccessRight.SetUserRight(btn);			
					iReport1.DataContainer = "InputTable"; 
					iReport1.QueryCondition = "compid,classhid,classmid,classbid,deptid,codeasc,meansid,endmeansid,";
					compid.iValue = Belneren.Web.Business.Business.Compid;
				
					string sql ="select classhname,classhid from assclassh";
					classhid.DataBind(sql,true,iItemType.ItemIsString,"0");

					// Bound after classhid so its current value drives the filter; classbid below
					// likewise uses both values just bound.
					string sql2 ="select classmname,classmid from assclassm where classhid = '" + SqlText(classhid.iValue) + "'";
					classmid.DataBind(sql2,true,iItemType.ItemIsString,"0");
				
					string sql3 ="select classbname,classbid from assclassb where classhid = '" + SqlText(classhid.iValue) + "' and classmid = '" + SqlText(classmid.iValue) + "'";
					classbid.DataBind (sql3,true,iItemType.ItemIsString,"0");
				
					// The department list is filtered by the session's compid entry, which must
					// exist, since calling ToString on a missing entry throws.
					string sql4 ="select name,deptid from dept where compid = '" + SqlText(Session["compid"].ToString()) + "'";
					deptid.DataBind(sql4,true,iItemType.ItemIsString,"0");

					// Fixed filter: only apcodeb rows whose otherid is ASC feed the code list.
					string sql5 ="select othername,code from apcodeb where otherid = 'ASC'";
					codeasc.DataBind(sql5,true,iItemType.ItemIsString,"0");
				}
			}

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
			protected void classhid_SelectedIndexChanged(object sender, EventArgs e)
			{
				string sql6 ="select classmname,classmid from assclassm where classhid = '" + SqlText(classhid.iValue) + "'";
				classmid.DataBind(sql6,true,iItemType.ItemIsString,"0");

				// Uses classmid after its rebind above, so the lower list matches the newly loaded
				// middle list.
				string sql7 ="select classbname,classbid from assclassb where classhid = '" + SqlText(classhid.iValue) + "' and classmid = '" + SqlText(classmid.iValue) + "'";
				classbid.DataBind (sql7,true,iItemType.ItemIsString,"0");
			}
			/// <summary>
			/// Changing the middle list affects only classbid, so classhid and classmid keep their
			/// items.
			/// </summary>
			protected void classmid_SelectedIndexChanged(object sender, EventArgs e)
			{
				string sql8 ="select classbname,classbid from assclassb where classhid = '" + SqlText(classhid.iValue) + "' and classmid = '" + SqlText(classmid.iValue) + "'";
				classbid.DataBind (sql8,true,iItemType.ItemIsString,"0");
			}

		}
	}
