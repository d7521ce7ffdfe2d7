/*
 * Edits the unit prices of one product, taken from the productid query string, for the current
 * company in an editable grid inside an UpdatePanel. Page_Load configures the grid's buttons and
 * client script handlers on every request. On the first request it sets the schemas and defaults,
 * optionally runs the toolbar query, and then binds the grid. BindGrid reads the rows, and when
 * there are none it binds a single hidden row marked as an add row. QueryBtn rebinds the grid on
 * demand.
 */
namespace PurchaseOrder
{
	using System;
	using Belneren.Web.DataAccess;
	using Belneren.Web;
	using Belneren.Web.Business;
	using Belneren.Web.UI.WebControls;
	using Belneren.Web.UI.HtmlControls;
	using Belneren.Web.UI;
	using Belneren.Web.Utility;
	public class UniPriceEditPage: System.Web.UI.Page
	{
		#region '產生之Function(WebFormManager)'
		string SqlStr;
		protected sMasterFormToolBar btn;
		protected System.Web.UI.ScriptManager ScriptManager1;
		protected iPanel Panel1;
		protected iHtmlInputHidden compid;
		protected iTextBox productid;
		protected iTextBox productname;
		protected iTextBox spec;
		protected iTextBoxNumeric stprice;
		protected iPanel iEditGridView_HiddenPanel;
		protected iTextBox compid_GridViewEdit;
		protected iTextBox productid_GridViewEdit;
		protected iTextBoxNumeric bodyno_GridViewEdit;
		protected iDropDownInput codeuni_GridViewEdit;
		protected iSelectDate ddate_GridViewEdit;
		protected iTextBoxNumeric uniprice_GridViewEdit;
		protected iPanel iEditGridView_ParentRequest;
		protected iTextBox compid_ParentKey;
		protected iTextBox productid_ParentKey;
		protected System.Web.UI.UpdatePanel iEditGridView_UpdatePanel1;
		protected iEditGridView Grid1;
		protected System.Web.UI.WebControls.Button QueryBtn;
		#region 'LoadPage'
		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Both hidden panels are hidden through inline style on every request.
			iEditGridView_HiddenPanel.Attributes["style"] = "display:none";
			iEditGridView_ParentRequest.Attributes["style"] = "display:none";
            //Grid1 Grid_SetProperty設定
            //Header名稱
			Grid1.Columns[0].HeaderText = iMessage.GetString("btn_Del");
			Grid1.Attributes["bordercolor"]				    = "#666666";
			//新增
			Grid1.ButtonItemLayOut.AllowAddNew               = true;
			Grid1.ButtonItemLayOut.AddButtonText             = iMessage.GetString("btn_New");
			//刪除
			Grid1.ButtonItemLayOut.AllowDelete               = true;
			Grid1.ButtonItemLayOut.DelButtonText             = iMessage.GetString("btn_Del");
			// These names refer to client-side functions that the grid calls when a row is added
			// or deleted.
			Grid1.ScriptEvents.AddNewRowHandler 	            = "iEditGridView_AddNewRow()";
			Grid1.ScriptEvents.DeleteRowHandler 	            = "iEditGridView_DeleteRow()";
			//啟動FormMode 必加
			btn.DataContainer = Panel1;
			if (!IsPostBack)
			{
				btn.DataSchema = "por0101f";
				codeuni_GridViewEdit.DataSchema             = "por0101bg";
				codeuni_GridViewEdit.FieldID                = "codeuni";
				// The editor's date field defaults to today.
				ddate_GridViewEdit.iValue = iDateFunctions.Today();
				compid.iValue      = Business.Compid;
				//加入自動查詢程式
				if (Request.QueryString["npg"] != "newload") btn.QueryAction();
				BindGrid();
			}
		}
		#endregion
		#region 'SqlEscape'
		private static string SqlEscape(string value)
		{
			// Escapes quotes by doubling them. A missing value stays null.
			return value == null ? value : value.Replace("'", "''");
		}
		#endregion
		#region 'BindGrid'
		private void BindGrid()
		{
			SqlStr 
			    = " select prouniprice.*  ,apcodeb.othername as  apcodeb_othername";
			SqlStr 
			    += " from prouniprice";
			SqlStr 
			    += "  Left Join apcodeb on apcodeb.code=prouniprice.codeuni and apcodeb.otherid = 'UNI'";
			// A missing productid query string makes SqlEscape return null, and C# concatenates
			// null as an empty string, which gives productid=''. The unit names come from apcodeb
			// rows whose otherid is UNI.
			SqlStr = SqlStr + " where prouniprice.productid='" + SqlEscape(Request.QueryString["productid"]) + "'" + " and prouniprice.compid='" + SqlEscape(Business.Compid) + "'";
			BaseDataProvider Database = DbSelector.GetDbClass();
			System.Data.DataView view1 = Database.GetDataView(SqlStr);
			// An empty view would bind no rows, so the else branch binds a copy of the view's
			// schema with one blank row.
			if (view1.Count > 0)
			{
				Grid1.DataSource = view1;
				Grid1.DataBind();
			}
			else
			{
				System.Data.DataTable dTable = view1.ToTable();
				dTable.Rows.Add(dTable.NewRow());
				Grid1.DataSource = dTable;
				Grid1.DataBind();
				// Rows[0] exists because exactly one row was added. It is marked as an add row,
				// coloured light green and hidden.
				Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";
				Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
				Grid1.Rows[0].Attributes["style"]  = "display:none";
				dTable.Dispose();
			}
			// The grid is given the UpdatePanel before its script is registered.
			Grid1.iUpdatePanel = iEditGridView_UpdatePanel1;
			Grid1.RegisterScript();
			// The connection is closed and disposed, and the view is disposed, after binding in
			// both branches.
			Database.Disconnect();
			Database.Dispose();
			view1.Dispose();				
		}
		#endregion
        #region 'QueryBtn_Click'
		protected void QueryBtn_Click(object sender, EventArgs e) 
		{
        	// Rebuilds the statement from the query string and rebinds the grid.
        	BindGrid();
		}
		#endregion
		#endregion
	}
}
