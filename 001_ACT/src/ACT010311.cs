/*
 * Shows a report for the current company up to a chosen month, driven by a report toolbar. The
 * report is linked to the toolbar on every request. On first load the page sets the schema, user
 * rights, the input container, the condition fields and the default values. Each toolbar button
 * then maps to one report action.
 */
using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace ACT
{
    public partial class ACT010311 : System.Web.UI.Page
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iReportToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iTextBoxMonth endyymm;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.WebControls.iReport iReport1;

        protected void Page_Load(object sender, EventArgs e)
        {
            // The link is made outside the first-load branch, so it also holds on postbacks, when
            // the buttons are handled.
            iReport1.LinkToolBar = this.btn;

            if (!this.Page.IsPostBack)
            {
                this.btn.DataSchema = "ACT010311";
                AccessRight.SetUserRight(this.btn);

                this.iReport1.DataContainer = "InputTable";
                // Names the controls whose values form the report condition, as a comma-terminated
                // list: compid and endyymm.
                this.iReport1.QueryCondition = "compid,endyymm,";

                compid.iValue = Business.Compid;
                // The month defaults to the current month in CN region time.
                endyymm.iValue = iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region);
            }

        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    iReport1.QueryAction();
                    break;

                case iButtonID.ExportExcel:
                    iReport1.ExportAction();
                    break;

                case iButtonID.FirstPage:
                    iReport1.toFirstPage();
                    break;

                case iButtonID.PreviousPage:
                    iReport1.toPreviousPage();
                    break;

                case iButtonID.NextPage:
                    iReport1.toNextPage();
                    break;

                case iButtonID.LastPage:
                    iReport1.toLastPage();
                    break;

                case iButtonID.Run:
                    // Run jumps to the page number held in the toolbar's PageIndex.
                    iReport1.toGotoPage(btn.PageIndex);
                    break;

            }
        }

    }
}
