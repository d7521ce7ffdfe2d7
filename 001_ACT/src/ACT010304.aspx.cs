/*
 * Drives an iReport listing filtered by company, an hid range, a sort flag, a date range and a
 * user. The toolbar is linked to the report on every request. On first load the code applies
 * rights, fills the user drop-down for the session's company and preselects the current user. Each
 * toolbar button is passed to the matching report action.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using Belneren.Web;
using Belneren.Web.Utility;
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace ACT
{
    public partial class ACT010304 : System.Web.UI.Page
    {

        protected void Page_Load(object sender, EventArgs e)
        {
            // Linked on every request, not only the first, so paging postbacks still reach the
            // report.
            iReport1.LinkToolBar = btn;
           
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ACT010304";
                //设置权限
                AccessRight.SetUserRight(btn);
                iReport1.DataContainer = "InputTable";
                // Every id listed here is a control on this page, including the sort check box and
                // the empid drop-down.
                iReport1.QueryCondition = "compid,hid,endhid,sort,ddate,endddate,empid,";
                compid.iValue = Business.Compid;
                ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);
                endddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);
                // The user list is taken from apuser for Session["compid"], escaped inline by
                // doubling quotes, rather than from Business.Compid.
                string strUSql = "select uname,userid from apuser where compid='" + Session["compid"].ToString().Replace("'", "''") + "'";
                empid.DataBind(strUSql, true, iItemType.ItemIsString, "0");
                // Comes after DataBind, which fills the list this value selects from.
                empid.iValue = Business.Userid;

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
                    // Run jumps to the page number held in btn.PageIndex.
                    iReport1.toGotoPage(btn.PageIndex);
                    break;
           
            }
        }

    }
}
