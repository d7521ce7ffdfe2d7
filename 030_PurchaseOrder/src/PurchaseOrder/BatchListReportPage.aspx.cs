/*
 * Drives a paged report from its toolbar. Page_Load links iReport1 to btn on every request. Only
 * on the first load does it set the toolbar schema, the user rights and the report's data
 * container and query fields. btn_ToolBarClick then turns each pressed button into one report call
 * for query, Excel export or page navigation.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;


namespace PurchaseOrder
{
    public class BatchListReportPage : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected iReportToolBar btn;
        protected iTextBox hid;
        protected iReport iReport1;
     
        protected void Page_Load(object sender, EventArgs e)
        {
            // This is set outside the IsPostBack test so it is also in place on postbacks, because
            // Page_Load runs before btn_ToolBarClick.
            iReport1.LinkToolBar = btn;
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "por0306";
                AccessRight.SetUserRight(btn);

                iReport1.DataContainer = "InputTable";
                // A comma-ended list of the control IDs the report's condition comes from; here it
                // holds only hid.
                iReport1.QueryCondition = "hid,";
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
                    // Run jumps to the page index held by the toolbar; any button not listed falls
                    // to default and does nothing.
                    iReport1.toGotoPage(btn.PageIndex);
                    break;

                default:
                    break;
            }
        }
    }
       
}
