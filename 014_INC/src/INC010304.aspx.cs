/*
 * Shows a report through iReport1, driven by the toolbar btn. On first load the page applies user
 * rights, names the input container and the fields the report reads as query conditions, and
 * defaults the company and the current month. Each toolbar button maps to one report action:
 * query, Excel export or page navigation.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace INC
{
    public partial class INC010304 : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // The link is set on every request, postbacks included, so the report always has the
            // toolbar.
            iReport1.LinkToolBar = btn;
            if (!IsPostBack)
            {
                btn.DataSchema = "INC010304";
                Belneren.Web.Business.AccessRight.SetUserRight(btn);
                iReport1.DataContainer = "InputTable";
                // Comma-separated names of the inputs whose values the report uses as conditions:
                // company, month and the empid range.
                iReport1.QueryCondition = "compid,yymm,empid,endempid,";
                compid.iValue = Belneren.Web.Business.Business.Compid;
                yymm.iValue = Belneren.Web.Utility.iDateFunctions.thisMonth();
            }
        }
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            switch (btn.ButtonID)
            {
                case Belneren.Web.iButtonID.Query:
                    iReport1.QueryAction();
                    break;
                case Belneren.Web.iButtonID.ExportExcel:
                    iReport1.ExportAction();
                    break;
                case Belneren.Web.iButtonID.FirstPage:
                    iReport1.toFirstPage();
                    break;
                case Belneren.Web.iButtonID.PreviousPage:
                    iReport1.toPreviousPage();
                    break;
                case Belneren.Web.iButtonID.NextPage:
                    iReport1.toNextPage();
                    break;
                case Belneren.Web.iButtonID.LastPage:
                    iReport1.toLastPage();
                    break;
                case Belneren.Web.iButtonID.Run:
                    // Run jumps to the page number the toolbar holds in PageIndex.
                    iReport1.toGotoPage(btn.PageIndex);
                    break;
            }
        }    
    }
}
