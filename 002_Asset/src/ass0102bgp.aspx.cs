/*
 * Shows the detail rows of one asset in a grid and lets the toolbar delete them. On first load it
 * builds a query from the compid and meansid query-string values, joins department, two code-table
 * lookups and user names, runs it and binds the grid. The query text is kept in ViewState so that
 * paging and deletion on later postbacks reuse the same rows. A request with npg=newload binds
 * nothing.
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
using Belneren.Web;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;

namespace Asset
{
    public partial class MeansDetailGridPage : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            string SqlStr = "";

            btn.IsDisplay = false;
            Grid1.Attributes["bordercolor"] = "#666666";
           
            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0102bg";
                if (Request.QueryString["npg"] != "newload")
                {
                    SqlStr = " select assmeansb.*  ,dept.name as  dept_name,apcodeb.othername as  apcodeb_othername,u1.othername as  u1_othername,apuser.uname as  apuser_uname";

                    // Adds an hpstr column to each row with the SQL || operator: compid C1,
                    // meansid M1 and bodyno 3 give compid=C1&meansid=M1&bodyno=3.
                    SqlStr += ",'compid='||assmeansb.compid||'&meansid='||assmeansb.meansid||'&bodyno='||assmeansb.bodyno as hpstr ";

                    SqlStr += " from assmeansb";

                    SqlStr += "  Left Join dept on dept.deptid=assmeansb.deptid  left join apcodeb on apcodeb.otherid = 'ASW' and apcodeb.code = assmeansb.codeasw  Left Join apcodeb  u1 on u1.code=assmeansb.codeasc and u1.otherid = 'ASC'  Left Join apuser on apuser.userid=assmeansb.userid";

                    // Single quotes in the query-string values are doubled, so a'b is written as
                    // a''b inside the literal. A missing value becomes an empty string.
                    SqlStr += " where assmeansb.compid='" + (Request.QueryString["compid"] ?? "").Replace("'", "''") + "' and assmeansb.meansid='" + (Request.QueryString["meansid"] ?? "").Replace("'", "''") + "'";

                    this.ViewState["SqlStr"] = SqlStr;

                    BaseDataProvider dbclsss = DbSelector.GetDbClass();
                    System.Data.DataView myview = dbclsss.GetDataView(SqlStr);
                    // When there are rows the grid restarts at page 0; when there are none it is
                    // bound to null, which clears earlier rows.
                    if (myview.Count > 0)
                    {
                        Grid1.CurrentPageIndex = 0;
                        this.Grid1.DataSource = myview;
                        this.Grid1.DataBind();
                    }
                    else
                    {
                        this.Grid1.DataSource = null;
                        this.Grid1.DataBind();
                    }

                    myview = null;
                    dbclsss.Disconnect();
                    dbclsss.Dispose();
                }
            }
        }
        protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
        {
            Grid1.CurrentPageIndex = e.NewPageIndex;
            // Rebinds from the SQL saved on first load, so this needs a first load without
            // npg=newload.
            this.Grid1.BindGrid(this.ViewState["SqlStr"].ToString());
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            switch (btn.ButtonID)
            {
                // Only ConfirmDel is handled here.
                case iButtonID.ConfirmDel: btn.DeleteAction(Grid1, this.ViewState["SqlStr"].ToString()); break;
            }
        }
    }
}
