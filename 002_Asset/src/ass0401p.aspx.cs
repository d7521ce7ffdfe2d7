/*
 * Runs a paged report over a date range for the current company. On first load it applies user
 * rights and tells iReport1 to read inddate, endinddate and compid from InputTable. Toolbar clicks
 * for query, Excel export and paging are forwarded to the report, and Run goes to the page in
 * btn.PageIndex.
 */
using System;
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
    public partial class DateRangeReportPage : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // The report is linked on every request so that the toolbar handler can drive it after
            // postbacks.
            iReport1.LinkToolBar = btn;

            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0401";
                AccessRight.SetUserRight(btn);

                iReport1.DataContainer = "InputTable";
                iReport1.QueryCondition = "inddate,endinddate,compid,";
                compid.iValue = Belneren.Web.Business.Business.Compid;
            }
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            switch (btn.ButtonID)
            {
                case iButtonID.Query: iReport1.QueryAction(); break;
                case iButtonID.ExportExcel: iReport1.ExportAction(); break;
                case iButtonID.FirstPage: iReport1.toFirstPage(); break;
                case iButtonID.PreviousPage: iReport1.toPreviousPage(); break;
                case iButtonID.NextPage: iReport1.toNextPage(); break;
                case iButtonID.LastPage: iReport1.toLastPage(); break;
                case iButtonID.Run: iReport1.toGotoPage(btn.PageIndex); break;
            }
        }
    }
}
