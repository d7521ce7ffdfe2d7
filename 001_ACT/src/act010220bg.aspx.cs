/*
 * Shows the actmainb rows for one course and company taken from the query string, joined with dept
 * for a department name, and lets the toolbar delete from that grid. The SQL is built only on a
 * first load marked npg=newload and is stored in ViewState. Paging and the delete confirmation
 * read it back from there on later postbacks.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.UI.WebControls;
using Belneren.Web;
using Belneren.Web.Business;

namespace ACT
{
    public partial class act010220bg : System.Web.UI.Page
    {
        protected void Page_Load(object sender, System.EventArgs e)
        {
            string strSql = "";            
            // The toolbar is hidden on every request, postbacks included.
            this.btn.IsDisplay = false;
            Grid1.Attributes["bordercolor"] = "#666666";
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "act010220bg";
                //------------------------------fisrtLoad	
                if (Request.QueryString["npg"] == "newload")
                {
                    strSql = " select actmainb.*  ,dept.name as  dept_name";
                    // hpstr joins values with the || operator into a query-string fragment: for
                    // compid A, courseid C1, yymm M and deptid D it yields
                    // compid=A&courseid=C1&yymm=M&deptid=D.
                    strSql += ",'compid='||actmainb.compid||'&courseid='||actmainb.courseid||'&yymm='||actmainb.yymm||'&deptid='||actmainb.deptid as hpstr ";
                    strSql +=" from actmainb";
                    // The LEFT JOIN keeps actmainb rows that have no matching dept; their
                    // dept_name is null.
                    strSql +=" left join dept on dept.deptid = actmainb.deptid";
                    strSql += " where courseid='" + SqlText(Request.QueryString["courseid"]) + "' and actmainb.compid='" + SqlText(Request.QueryString["compid"]) + "'";
                    // Stored under SqlStr before the query runs; Grid1_PageIndexChanged and
                    // btn_ToolBarClick read this key, so they rely on a first visit marked
                    // newload.
                    this.ViewState.Add("SqlStr", strSql);
                   
                    BaseDataProvider myDb = DbSelector.GetDbClass();
                    DataView myDv = myDb.GetDataView(strSql);
                    if (myDv.Count > 0)
                    {
                        // A fresh result always starts on the first grid page.
                        Grid1.CurrentPageIndex = 0;
                        Grid1.DataSource = myDv;
                        Grid1.DataBind();
                    }
                    else
                    {
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    myDv = null;
                    myDb.Disconnect();
                    // Disconnect comes before Dispose.
                    myDb.Dispose();
                }
            }
        }

        protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
        {
            Grid1.CurrentPageIndex = e.NewPageIndex;
            // BindGrid is given the saved SQL, so each page change runs the same filtered query
            // again.
            Grid1.BindGrid(this.ViewState["SqlStr"].ToString());
        }

        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            if (btn.ButtonID == iButtonID.ConfirmDel)
            {
                // The toolbar receives the grid and the saved SQL for the delete; no other button
                // is handled on this page.
                btn.DeleteAction(Grid1, this.ViewState["SqlStr"].ToString());
            }
        }

        private static string SqlText(string value)
        {
            // Doubles single quotes so each query-string value stays one literal; a missing
            // parameter becomes an empty string.
            return value == null ? "" : value.Replace("'", "''");
        }

    }
}
