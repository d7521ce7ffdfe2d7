/*
 * A grid editor for rows of the desktoprole table. The grid is loaded with isdis set to 'false'.
 * Add rebuilds a table from the grid's text boxes and appends a blank row flagged 'true', and only
 * that row's RoleId stays editable. Save turns each row into an INSERT when flagged 'true' or a
 * rolename UPDATE otherwise, and runs them in one transaction. Delete removes the ids listed in
 * delRecord from three tables. Saving and deleting finish by rebinding from the database.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.UI.WebControls;

using System.Data;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
namespace EIS
{
    public partial class tmpRole : System.Web.UI.Page
    {
        /// <summary>
        /// Save appends statements here; each request builds a new page instance, so it starts
        /// empty.
        /// </summary>
        private string sqlstr = "";
        protected void Page_Load(object sender, EventArgs e)
        {
            // Headers and button labels are reapplied on every request, postbacks included.
            IDataGrid1.Columns[1].HeaderText = iMessage.GetTitle("EIS_tmpRole_Code");
            IDataGrid1.Columns[2].HeaderText = iMessage.GetTitle("EIS_tmpRole_name");
            AddBtn.Text = iMessage.GetString("btn_New");
            SaveBtn.Text = iMessage.GetString("btn_Save");
            DelBtn.Text = iMessage.GetString("btn_Del");
            if (!IsPostBack)
            {
                BindGrid();
            }
        }
        protected void AddBtn_Click(object sender, EventArgs e)
        {
            DataTable dt = getDataTable();
            DataRow newRow = dt.NewRow();
            newRow["roleid"] = "";
            newRow["rolename"] = "";
            // 'true' marks a row not yet in the database; it drives both the editable id and the
            // INSERT branch on save.
            newRow["isdis"] = "true";
            dt.Rows.Add(newRow);
            IDataGrid1.DataSource = dt;
            IDataGrid1.DataBind();
        }
        protected void IDataGrid1_ItemDataBound(object sender, System.Web.UI.WebControls.DataGridItemEventArgs e)
        {
            if (e.Item.ItemType == ListItemType.Item || e.Item.ItemType == ListItemType.AlternatingItem)
            {
                iTextBox RoleId = (iTextBox)e.Item.FindControl("RoleId");
                iTextBox isdis = (iTextBox)e.Item.FindControl("isdis");
                // Loaded rows keep their id read-only because that id is the key used by the
                // UPDATE.
                RoleId.Enabled = (isdis.iValue == "true");
            }
        }
        protected void DelBtn_Click(object sender, EventArgs e)
        {
            string sql = "";
            string cde = Request["delRecord"];
            // Split never returns null, so the check below always passes; empty entries, as from
            // "a,,b" or a trailing comma, are skipped.
            string[] key = cde.Split(',');
            if (key != null)
            {
                foreach (string itemkey in key)
                {
                    if (itemkey != "")
                    {
                        // Each id is deleted from desktoprole, desktoproleh and desktoproleb in
                        // one transaction, with quotes doubled by SqlText.
                        sql += "delete from desktoprole where roleid='" + SqlText(itemkey) + "';";
                        sql += "delete from desktoproleh where roleid='" + SqlText(itemkey) + "';";
                        sql += "delete from desktoproleb where roleid='" + SqlText(itemkey) + "';";
                    }
                }
            }
            // With no ids, nothing is sent to the database, but the grid is still rebound.
            if (sql != "")
            {
                BaseDataProvider factory = DbSelector.GetDbClass();
                factory.RunSqlTransaction(sql);
                factory.Disconnect();
                factory.Dispose();
            }
            BindGrid();
        }
        protected void SaveBtn_Click(object sender, EventArgs e)
        {
            DataTable sqldt = getDataTable();
            foreach (DataRow dr in sqldt.Rows)
            {
                // For example, a new row "R1" produces an INSERT and a loaded row "R2" a rolename
                // UPDATE; all statements go to a single RunSqlTransaction call.
                if (dr["isdis"].ToString() == "true")
                {
                    sqlstr += "insert into desktoprole(roleid,rolename)values('" + SqlText(dr["roleid"].ToString()) + "','" + SqlText(dr["rolename"].ToString()) + "');";
                }
                else
                {
                    sqlstr += "update desktoprole set rolename='" + SqlText(dr["rolename"].ToString()) + "' where roleid='" + SqlText(dr["roleid"].ToString()) + "';";
                }
            }
            BaseDataProvider factory = DbSelector.GetDbClass();
            factory.RunSqlTransaction(sqlstr);
            factory.Disconnect();
            factory.Dispose();
            BindGrid();
            iMessage.MsgBox(this, iMessage.GetString("Save_Success"));
        }
        /// <summary>
        /// Doubles single quotes so the value can sit inside a SQL string literal; null passes
        /// through unchanged.
        /// </summary>
        private static string SqlText(string value)
        {
            return value == null ? value : value.Replace("'", "''");
        }
        private void BindGrid()
        {
            #region Bind Grid Content
            // The constant 'false' for isdis marks every loaded row as existing.
            string sql = "select roleid,rolename,'false' as isdis from desktoprole order by roleid";
            BaseDataProvider factory = DbSelector.GetDbClass();
            DataView dv = factory.GetDataView(sql);
            IDataGrid1.DataSource = dv;
            IDataGrid1.DataBind();
            dv.Dispose();
            factory.Disconnect();
            factory.Dispose();
            #endregion
        }
        private DataTable getDataTable()
        {
            DataTable dt = new DataTable();
            dt.Columns.Add(new DataColumn("roleid", typeof(string)));
            dt.Columns.Add(new DataColumn("rolename", typeof(string)));
            dt.Columns.Add(new DataColumn("isdis", typeof(string)));
            foreach (DataGridItem item in IDataGrid1.Items)
            {
                string RoleId = ((iTextBox)item.FindControl("RoleId")).iValue;
                string RoleName = ((iTextBox)item.FindControl("RoleName")).iValue;
                string isdis = ((iTextBox)item.FindControl("isdis")).iValue;
                // Rows with an empty RoleId are dropped, so a blank added row that is never filled
                // in is neither saved nor carried over to the next Add.
                if (RoleId != "")
                {
                    DataRow newRow = dt.NewRow();
                    newRow["roleid"] = RoleId;
                    newRow["rolename"] = RoleName;
                    newRow["isdis"] = isdis;
                    dt.Rows.Add(newRow);
                }
            }
            return dt;
        }
    }
}
