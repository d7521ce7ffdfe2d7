/*
 * Lists account groups in a paged grid, filtered by a group-id range and an optional cdit code,
 * and deletes selected rows through the toolbar. Page_Load sets up the toolbar and fills the cdit
 * dropdown only on the first request. Every later postback, whether a toolbar click or a grid page
 * change, first calls GetSql to rebuild SqlStr from the filter controls and then binds or deletes
 * with it. SqlStr is an instance field, and ASP.NET creates a new page object for each request, so
 * the field starts empty and must be rebuilt before each use.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml.XPath;
using System.Xml.Xsl;

using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;

namespace ACT
{
    public partial class ACT010101g : System.Web.UI.Page
    {
        protected global::Belneren.Web.Business.sMasterGridToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iTextBox groupid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endgroupid;
        protected global::Belneren.Web.UI.WebControls.iDropDownList cdit;
        protected global::Belneren.Web.UI.WebControls.iDataGrid Grid1;
        private string SqlStr;

        protected void Page_Load(object sender, EventArgs e)
        {
            this.Grid1.Attributes["bordercolor"] = "#666666";
            // Toolbar rights, the hidden toolbar state and the dropdown items are set only on
            // first load; the border color is reapplied on every request.
            if (!this.Page.IsPostBack)
            {         
                this.btn.DataSchema = "ACT010101g";
                AccessRight.SetUserRight(this.btn);
                this.btn.IsDisplay = false;

                string CdSql = "select othername,code from apcodeb where otherid='cdit'";
                this.cdit.DataBind(CdSql, true);
            }
        }

        protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
        {
            // GetSql must run before the rebind because SqlStr is empty on a new request;
            // rebuilding it here keeps the filters shown in the form applied to every page.
            GetSql();
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid(SqlStr);
        }

        private static string SqlText(string value)
        {
            // Doubles each single quote so the value fits inside a quoted SQL literal, e.g. ab'c
            // becomes ab''c; null gives an empty string.
            return value == null ? "" : value.Replace("'", "''");
        }

        private void GetSql()
        {
            string WhereStr = "";

            // Only one range shape is used: end only gives <=, start only gives >=, and both give
            // between; with neither, no group condition is added.
            if ((endgroupid.iValue != "") && (groupid.iValue == ""))
            {
                WhereStr += "actgroup.groupid <= '" + SqlText(endgroupid.iValue) + "' and ";
            }
            else if ((endgroupid.iValue == "") && (groupid.iValue != ""))
            {
                WhereStr += "actgroup.groupid >= '" + SqlText(groupid.iValue) + "' and ";
            }
            else if ((endgroupid.iValue != "") && (groupid.iValue != ""))
            {
                WhereStr += "actgroup.groupid between '" + SqlText(groupid.iValue) + "' and '" + SqlText(endgroupid.iValue) + "' and ";
            }
            if (cdit.iValue != "")
            {
                WhereStr += "actgroup.cdit='" + SqlText(cdit.iValue) + "' and ";
            }
            if (WhereStr != "")
            {
                // Every condition ends in " and ", so the last five characters are cut; e.g. cdit
                // A with no range yields " where actgroup.cdit='A'". With no conditions at all,
                // the query has no where clause and returns every group.
                WhereStr = " where " + WhereStr.Substring(0, WhereStr.Length - 5);
            }

            // The left join keeps groups whose cdit has no apcodeb match, leaving
            // apcodeb_othername null. hpstr is text such as groupid=G01, built with the SQL ||
            // concatenation operator.
            SqlStr= " select actgroup.*  ,apcodeb.othername as apcodeb_othername,'groupid='||actgroup.groupid as hpstr  "+
                    " from actgroup left join apcodeb on apcodeb.code=actgroup.cdit and apcodeb.otherid='cdit' " + WhereStr;
        }


        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            GetSql();
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    BaseDataProvider bs = DbSelector.GetDbClass();
                    DataView Dv = bs.GetDataView(SqlStr);
                    // An empty result shows the no-data message and binds null, so rows from an
                    // earlier query are cleared.
                    if (Dv.Count == 0)
                    {
                        this.btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // A new query always starts at page 0, so a page index left from earlier
                        // paging is not reused.
                        Grid1.CurrentPageIndex = 0;
                        Grid1.DataSource = Dv;
                        Grid1.DataBind();
                    }
                    bs.Disconnect();
                    break;
                case iButtonID.ConfirmDel:
                    // The toolbar gets both the grid and the freshly built SqlStr for the delete.
                    this.btn.DeleteAction(Grid1, SqlStr);
                    break;

            }
        }

    }
}
