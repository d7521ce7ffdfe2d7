/*
 * Lists the assmeansimp rows for the compid and meansid given in the query string, with the
 * othername of the matching apcodeb code. The query runs only on the first load, and not at all
 * when npg is newload. Its text is kept in ViewState, so paging and delete on later postbacks
 * reuse the same query without rebuilding it.
 */
using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace Asset
{
    public class ass0104bg : Page
    {
        protected HtmlForm form1;
        protected sDetailGridToolBar btn;
        protected iDataGrid Grid1;

        protected void Page_Load(object sender, EventArgs e)
        {
            String SqlStr = "";
            btn.IsDisplay = false;   
            Grid1.Attributes["bordercolor"] = "#666666";

            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0104bg";

                // With npg=newload the query is skipped, so the grid stays unbound and ViewState
                // holds no SqlStr.
                if (Request.QueryString["npg"] != "newload")
                {
                    SqlStr = " select assmeansimp.*  ,apcodeb.othername as  apcodeb_othername" ;
                    // bodyno is cast to varchar so it can be joined with ||. For example, compid
                    // 01, meansid A001 and bodyno 3 give compid=01&meansid=A001&bodyno=3.
                    SqlStr += ",'compid='||assmeansimp.compid||'&meansid='||assmeansimp.meansid||'&bodyno='|| cast(assmeansimp.bodyno as varchar) as hpstr ";
                    SqlStr += " from assmeansimp";
                    // Only apcodeb rows with otherid ASI are joined. The left join keeps
                    // assmeansimp rows that have no matching code, and their apcodeb_othername is
                    // null.
                    SqlStr += "  left join apcodeb on code=codeasi and otherid='ASI'";
                    // A missing query-string key becomes an empty string through SqlQuote instead
                    // of null.
                    SqlStr += " where assmeansimp.compid='" + SqlQuote(Request.QueryString["compid"]) + "' and meansid='" + SqlQuote(Request.QueryString["meansid"]) + "'";

                    // Saved because Grid1_PageIndexChanged and btn_ToolBarClick run on postbacks,
                    // where this block is skipped.
                    ViewState["SqlStr"] = SqlStr;
                    BaseDataProvider provider = DbSelector.GetDbClass();
                    DataView view = provider.GetDataView(SqlStr);
                    if (view.Count > 0)
                    {
                        Grid1.CurrentPageIndex = 0;
                        Grid1.DataSource = view;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // Binding null clears the grid when no rows match.
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    view = null;
                    provider.Disconnect();
                    provider.Dispose();
                }
            }
        }

        /// <summary>
        /// Doubles each single quote, so a'b becomes a''b. A null value becomes an empty string.
        /// </summary>
        private static string SqlQuote(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
        {
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid((string)ViewState["SqlStr"]);
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            switch (btn.ButtonID)
            {
                case iButtonID.ConfirmDel:
                    btn.DeleteAction(Grid1, (string)ViewState["SqlStr"]);
                    break;
            }
        }
    }
}
