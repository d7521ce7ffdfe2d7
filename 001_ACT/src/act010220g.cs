/*
 * Lists the current company's course headers in a paged grid, filtered by an optional course-id
 * range, and deletes selected rows through the toolbar. GetSql rebuilds SqlStr from the filter
 * controls and must run before each query, page change or delete, because the field starts empty
 * on every request. The company condition is always included, so results never cross companies.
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
    public partial class act010220g : System.Web.UI.Page
    {
        protected global::Belneren.Web.Business.sMasterGridToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iTextBox courseid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endcourseid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.WebControls.iDataGrid Grid1;

        private string SqlStr;

        protected void Page_Load(object sender, EventArgs e)
        {
            this.Grid1.Attributes["bordercolor"] = "#666666";
            if (!this.Page.IsPostBack)
            {         
                this.btn.DataSchema = "act010220g";
                // compid is set on first load and read by GetSql for the company filter.
                compid.iValue = Business.Compid;

                this.btn.IsDisplay = false;
                AccessRight.SetUserRight(this.btn);

            }
        }

        protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
        {
            // SqlStr must be rebuilt here, because a paging postback starts with it empty.
            GetSql();
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid(SqlStr);
        }

        private static string SqlText(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        private void GetSql()
        {
            string WhereStr = "";

            // Only one range shape is used: end only gives <=, start only gives >=, and both give
            // between; with neither, only the company filter applies.
            if ((endcourseid.iValue != "") && (courseid.iValue == ""))
            {
                WhereStr += "actcourseh.courseid <= '" + SqlText(endcourseid.iValue) + "' and ";
            }
            else if ((endcourseid.iValue == "") && (courseid.iValue != ""))
            {
                WhereStr += "actcourseh.courseid >= '" + SqlText(courseid.iValue) + "' and ";
            }
            else if ((endcourseid.iValue != "") && (courseid.iValue != ""))
            {
                WhereStr += "actcourseh.courseid between '" + SqlText(courseid.iValue) + "' and '" + SqlText(endcourseid.iValue) + "' and ";
            }
            string ComStr = "";
            // The company condition is added unconditionally, so every query is limited to one
            // company.
            ComStr = ComStr + "actcourseh.compid='" + SqlText(compid.iValue) + "' and ";


            // Removes the trailing " and " (five characters) from the company condition.
            ComStr = ComStr.Substring(0, ComStr.Length - 5);

            if (WhereStr != "")
            {
                // WhereStr still ends in " and ", which joins it to ComStr; e.g. courseid A alone
                // with company 01 gives " where actcourseh.courseid >= 'A' and
                // actcourseh.compid='01'".
                WhereStr = " where " + WhereStr + ComStr;
            }
            else
            {
                WhereStr = " where " + ComStr;
            }
                
            // hpstr is text such as courseid=C1&compid=01, built with the || concatenation
            // operator.
            SqlStr= " select actcourseh.*  ,'courseid='||actcourseh.courseid||'&compid='||actcourseh.compid as hpstr  "+
                    " from actcourseh " + WhereStr ;

        }


        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            GetSql();
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    BaseDataProvider bs = DbSelector.GetDbClass();
                    DataView Dv = bs.GetDataView(SqlStr);
                    // An empty result shows the no-data message and binds null, clearing earlier
                    // rows.
                    if (Dv.Count == 0)
                    {
                        this.btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // A new query always starts at page 0.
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
