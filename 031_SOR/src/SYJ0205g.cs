/*
 * Lists material rows of the current company whose codebsi is 's', filtered by an optional matid
 * range and a substring of matname, and ordered by matid. GetSql writes the SQL into SqlStr, and
 * both the paging handler and the toolbar handler call it first because the field is empty on each
 * new request. Each row gets an hpstr fragment such as compid=C1&matid=M01, built in SQL with ||.
 * Query binds the rows from the first page or shows a no-data message, and ConfirmDel passes the
 * grid and the same SQL to the toolbar's delete action.
 */
using System;
using System.Data;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Utility;
using Belneren.Web.Business;
using System.Web.UI;
using Belneren.Web;
using System.Data.SqlClient;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

namespace SOR
{
    public class SYJ0205g : System.Web.UI.Page  //materialg
    {
        protected Belneren.Web.Business.sMasterGridToolBar btn;
        protected Belneren.Web.UI.WebControls.iTextBox matid;
        protected Belneren.Web.UI.WebControls.iTextBox endmatid;
        protected Belneren.Web.UI.WebControls.iTextBox matname;
        protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
        private string SqlStr;

        protected iHtmlInputHidden compid;
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal; null is
        /// returned as null.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }
        protected void Page_Load(object sender, System.EventArgs e)
        {
            //设置权限
            AccessRight.SetUserRight(this.btn);

            Grid1.Attributes["bordercolor"] = "#666666";

            if (!Page.IsPostBack)
            {
                this.btn.DataSchema = "SYJ0205g";
                this.btn.IsDisplay = false;

                // Set only on the first load; after that the hidden field carries the value
                // through postbacks.
                compid.iValue = Business.Compid;
            }
        }
        protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
        {
            // Must run before BindGrid, which is given the SQL rebuilt from the filter fields as
            // they are on this request.
            GetSql();
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid(SqlStr);
        }
        private void GetSql()
        {
            string strWhere = "";
            // End only gives <=, start only gives >=, and both give BETWEEN; for example, M01 and
            // M09 give "material.matid between 'M01' and 'M09'".
            if (endmatid.iValue != "" && matid.iValue == "")
            {
                strWhere += "material.matid <= '" + EscapeSql(endmatid.iValue) + "' and ";
            }
            else if (endmatid.iValue == "" && matid.iValue != "")
            {
                strWhere += "material.matid >= '" + EscapeSql(matid.iValue) + "' and ";
            }
            else if (endmatid.iValue != "" && matid.iValue != "")
            {
                strWhere += "material.matid between '" + EscapeSql(matid.iValue) + "' and '" + EscapeSql(endmatid.iValue) + "' and ";
            }
            if (matname.iValue != "") strWhere += "material.matname like '%" + EscapeSql(matname.iValue) + "%' and ";

            // codebsi='s' limits the list to the same basic characteristic that SYJ0205f sets on
            // new records.
            strWhere = strWhere + "material.compid ='" + EscapeSql(Business.Compid) + "' and material.codebsi='s' and ";


            strWhere += strWhere;
            if (strWhere != "")
            {
                // Drops the final " and " (five characters); the company clause means this branch
                // always runs.
                strWhere = " where " + strWhere.Substring(0, strWhere.Length - 5);
            }

            SqlStr = " select material.* "
                + " ,'compid='||material.compid||'&matid='||material.matid as hpstr"
                + " from material"
                + strWhere;
            SqlStr += " order by  material.matid";
        }
        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            GetSql();

            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    // 查询
                    BaseDataProvider cp = DbSelector.GetDbClass();
                    DataView dvs = cp.GetDataView(SqlStr);

                    if (dvs.Count == 0)
                    {
                        // Binding null on an empty result clears rows left from an earlier query.
                        btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {

                        // Resets to the first page because the new result may have fewer pages
                        // than the old index.
                        this.Grid1.CurrentPageIndex = 0;
                        this.Grid1.DataSource = dvs;
                        this.Grid1.DataBind();
                    }
                    cp.Disconnect();
                    break;

                case iButtonID.ConfirmDel:
                    btn.DeleteAction(this.Grid1, SqlStr);
                    break;
            }
        }
    }
}
