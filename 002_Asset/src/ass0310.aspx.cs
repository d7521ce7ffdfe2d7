/*
 * Drives an asset report whose inputs are the company, a date range and an asset id range. The
 * report is linked to the toolbar on every request. On the first request it sets the schema, user
 * rights, input container and the list of query fields. Toolbar buttons then map one-to-one onto
 * report actions: query, Excel export, and page navigation.
 */
using System;

using Belneren.Web;
using Belneren.Web.UI;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Utility;
using Belneren.Web.Business;
using System.Web.UI.HtmlControls;
namespace Asset
{
    public class MeansReportPage : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        //Belneren-ToolBar 
        protected Belneren.Web.UI.WebControls.iReportToolBar btn;
        protected Belneren.Web.UI.WebControls.iSelectDate ddate;
        protected Belneren.Web.UI.WebControls.iSelectDate endddate;
        protected Belneren.Web.UI.WebControls.iTextBox meansid;
        protected Belneren.Web.UI.WebControls.iTextBox endmeansid;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected iReport iReport1;

        protected void Page_Load(object sender, EventArgs e)
        {
            // Linked on every request, so toolbar clicks on postbacks reach the report.
            iReport1.LinkToolBar = btn;
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ass0310";
                AccessRight.SetUserRight(btn);
                iReport1.DataContainer = "InputTable";
                // Comma-separated names of the five input fields, compid included, with a trailing
                // comma.
                iReport1.QueryCondition = "compid,ddate,endddate,meansid,endmeansid,";
                compid.iValue = Belneren.Web.Business.Business.Compid;
            }
        }

        protected void btn_ToolBarClick(object sender, System.EventArgs e)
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
