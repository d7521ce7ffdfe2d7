/*
 * Edit form for one classhid and classmid pair. The toolbar fills the header fields in Panel1, and
 * an editable grid lists the matching assclassb rows. BindGrid takes its keys only from the query
 * string, runs the query and registers the grid's client script; it is called on the first load
 * and again from QueryBtn. The grid's add and delete buttons call client-side functions, and the
 * two helper panels are hidden with CSS on every request.
 */
using System;
using System.Linq;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace Asset
{
    public class ass0108sf : Page
    {
        string SqlStr;

        protected HtmlForm Form1;
        protected sMasterFormToolBar btn;
        protected ScriptManager ScriptManager1;
        protected iPanel Panel1;
        protected iTextBox classmid;
        protected iTextBox classmname;
        protected iHtmlInputHidden classhid;
        protected iPanel iEditGridView_HiddenPanel;
        protected iTextBox classhid_GridViewEdit;
        protected iTextBox classmid_GridViewEdit;
        protected iTextBox classbid_GridViewEdit;
        protected iTextBox classbname_GridViewEdit;
        protected iPanel iEditGridView_ParentRequest;
        protected iTextBox classhid_ParentKey;
        protected iTextBox classmid_ParentKey;
        protected UpdatePanel iEditGridView_UpdatePanel1;
        protected iEditGridView Grid1;
        protected System.Web.UI.WebControls.Button QueryBtn;

        protected void Page_Load(object sender, EventArgs e)
        {
            iEditGridView_HiddenPanel.Attributes["style"] = "display:none";
            iEditGridView_ParentRequest.Attributes["style"] = "display:none";
            // Column 0's header uses the same localized delete text as the delete button.
            Grid1.Columns[0].HeaderText = iMessage.GetString("btn_Del");
            Grid1.Attributes["bordercolor"] = "#666666";

            Grid1.ButtonItemLayOut.AllowAddNew = true;
            Grid1.ButtonItemLayOut.AddButtonText = iMessage.GetString("btn_New");
            Grid1.ButtonItemLayOut.AllowDelete = true;
            Grid1.ButtonItemLayOut.DelButtonText = iMessage.GetString("btn_Del");
            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()";
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()";

            // Assigned outside the postback check, so the container is set on every request.
            btn.DataContainer = Panel1;

            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0108bf";
                AccessRight.SetUserRight(btn); //依功能權取得按鈕狀態

                // With npg=newload the header query is skipped, but the grid is still bound from
                // the query-string keys.
                if (Request.QueryString["npg"] != "newload")
                {
                    btn.QueryAction();
                }
                BindGrid();
            }
        }

        private void BindGrid()
        {
            SqlStr = " select assclassb.*  ";
            SqlStr += " from assclassb";
            // Missing query-string keys become empty strings through SqlQuote.
            SqlStr += " where assclassb.classhid='" + SqlQuote(Request.QueryString["classhid"]) + "' and assclassb.classmid='" + SqlQuote(Request.QueryString["classmid"]) + "'";

            BaseDataProvider provider = DbSelector.GetDbClass();
            DataView view = provider.GetDataView(SqlStr);

            if (view.Count > 0)
            {
                Grid1.DataSource = view;
                Grid1.DataBind();
            }
            else
            {
                // With no rows, one blank row is added so the grid still renders a row. Rows[0]
                // exists because the table holds exactly that row. The row is tagged RowState.Add,
                // coloured lightgreen and hidden with display:none.
                DataTable table = view.ToTable();
                table.Rows.Add(table.NewRow()); //Add New Blank Row
                Grid1.DataSource = table;
                Grid1.DataBind();
                Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";
                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
                Grid1.Rows[0].Attributes["style"] = "display:none";
                table.Dispose();
            }
            // Runs after both branches, so the update panel and script are registered whether or
            // not rows were found.
            Grid1.iUpdatePanel = iEditGridView_UpdatePanel1;
            Grid1.RegisterScript();

            provider.Disconnect();
            provider.Dispose();
            view.Dispose();
        }

        /// <summary>
        /// Doubles each single quote, so a'b becomes a''b. A null value becomes an empty string.
        /// </summary>
        private static string SqlQuote(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        /// <summary>
        /// No page input changes the query, so this rebinds from the same query-string keys.
        /// </summary>
        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            BindGrid();
        }
    }
}
