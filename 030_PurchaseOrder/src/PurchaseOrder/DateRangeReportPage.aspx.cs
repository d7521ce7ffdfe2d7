/*
 * Runs a report filtered by start and end pairs for date, customer, product and order, plus a
 * hidden company ID. Page_Load links iReport1 to btn on every request. Only on the first load does
 * it set the schema, the company, the rights and the condition fields, and it starts both dates at
 * today. btn_ToolBarClick maps each toolbar button to one report call for query, export or paging.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;
using Belneren.Web.Utility;



namespace PurchaseOrder
{
    public class DateRangeReportPage : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected iReportToolBar btn;
        protected iSelectDate ddate;
        protected iSelectDate endddate;
        protected iTextBox custid;
        protected iTextBox endcustid;
        protected iTextBox productid;
        protected iTextBox endproductid;
        protected iTextBox ordid;
        protected iTextBox endordid;
        protected iHtmlInputHidden compid;
        protected iReport iReport1;

        protected void Page_Load(object sender, EventArgs e)
        {
            // This is done before the IsPostBack test so the link is also set on postbacks, when
            // btn_ToolBarClick needs it.
            iReport1.LinkToolBar = btn;
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "por0301";
                // The company is filled from Business.Compid so that compid, which is named in the
                // condition list, narrows the report.
                compid.iValue = Business.Compid;
                AccessRight.SetUserRight(btn);

                iReport1.DataContainer = "InputTable";
                // These are the control IDs whose values form the report condition, separated and
                // ended by commas; compid sits between the product pair and is not next to the
                // other hidden or paired fields.
                iReport1.QueryCondition = "ddate,endddate,custid,endcustid,productid,compid,endproductid,ordid,endordid,";
                // Both ends start at today in TW region time, so a first query without edits
                // covers a single day.
                ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.TW_Region);
                endddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.TW_Region);
                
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
                    // Run jumps to btn.PageIndex; buttons with no case fall to default and do
                    // nothing.
                    iReport1.toGotoPage(btn.PageIndex);
                    break;

                default:
                    break;
            }
        }
    }
}
