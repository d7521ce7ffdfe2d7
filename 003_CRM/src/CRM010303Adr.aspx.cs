/*
 * Shows every row of the crmcontect table in an editable grid with add and delete buttons. Each
 * request sets the grid's captions, border and client script handlers again. The database is read
 * only on the first load or when the query button is clicked.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Text;
using System.Data.SqlClient;
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;


namespace CRM
{
    public class CRM010303Adr : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected ScriptManager ScriptManager1;
        protected iPanel iEditGridView_HiddenPanel;
        protected iTextBox userid;
        protected iTextBox email;
        protected iTextBox memo;
        protected Button QueryBtn;
        protected iPanel iEditGridView_ParentRequest;
        protected iEditGridView Grid1;

        /// <summary>
        /// Grid settings sit outside the IsPostBack check, so they are applied again on every
        /// request, postbacks included.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            Grid1.Columns[0].HeaderText = iMessage.GetString("btn_Del");
            Grid1.Attributes["bordercolor"] = "#666666";
            Grid1.ButtonItemLayOut.AllowAddNew = true;
            Grid1.ButtonItemLayOut.AddButtonText = iMessage.GetString("btn_New") + "(Alt+E)";
            Grid1.ButtonItemLayOut.AllowDelete = true;
            Grid1.ButtonItemLayOut.DelButtonText = iMessage.GetString("btn_Del") + "(Alt+D)";
            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()";
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()";
            
            if (!IsPostBack)
            {
                // Passing null arguments works because the click handler never reads sender or e.
                QueryBtn_Click(null,null);
            }

        }

        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            String sql = " select * from crmcontect";
            BaseDataProvider db = DbSelector.GetDbClass();
            DataTable mydt = db.GetDataTable(sql);
            // An empty result gets one blank row, so the grid binds with at least one row rather
            // than none.
            if(mydt.Rows.Count == 0){
                mydt.Rows.Add(mydt.NewRow());
            }
            Grid1.DataSource = mydt;
            Grid1.DataBind();
            db.Disconnect();
            db.Dispose();
            mydt.Dispose();
        }
    }
}
