/*
 * Backs an asset report page with a toolbar, three linked class drop-downs, a date range and a
 * hidden company id. The first GET does the setup. It wires the report to the toolbar, applies
 * user rights, names the query-condition controls and fills the lists, each lower list filtered by
 * the ones above it. Toolbar clicks become query, export or paging calls on iReport1, and the
 * change handlers rebind the lower lists.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.UI.WebControls;

namespace Asset
{
    public class ass0304 : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected iReportToolBar btn;
        protected ScriptManager ScriptManager1;
        protected iDropDownList inclasshid;
        protected UpdatePanel UpdatePanel1;
        protected iDropDownList inclassmid;
        protected UpdatePanel UpdatePanel2;
        protected iDropDownList inclassbid;
        protected iSelectDate date;
        protected iSelectDate enddate;
        protected iHtmlInputHidden compid;
        protected iReport iReport1;

        /// <summary>
        /// Doubles each single quote so a control value can sit inside a quoted SQL literal; for
        /// example a'b becomes a''b, and null passes through as null.
        /// </summary>
        private static string SqlText(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // Runs on every request, postbacks included, while the setup below runs only on the
            // first request.
            iReport1.LinkToolBar = btn;
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ass0304";
                AccessRight.SetUserRight(btn);								//进行用户权限设置
                iReport1.DataContainer = "InputTable";						//设置数据来源表名
                // Comma-separated ids of the filter controls, ending in a comma; compid among them
                // is filled on the next line.
                iReport1.QueryCondition = "compid,inclasshid,inclassmid,inclassbid,date,enddate,";
                compid.iValue = Belneren.Web.Business.Business.Compid;

                string sql = "select classhname,classhid from assclassh";
                inclasshid.DataBind(sql, true, iItemType.ItemIsString, "0");

                // Reads inclasshid only after it has been bound, so this list is filtered by
                // whatever value the first list holds once filled.
                string sql1 = "select classmname,classmid from assclassm where classhid = '" + SqlText(inclasshid.iValue) + "'";
                inclassmid.DataBind(sql1, true, iItemType.ItemIsString, "0");

                string sql2 = "select classbname,classbid from assclassb where classhid = '" + SqlText(inclasshid.iValue) + "' and classmid = '" + SqlText(inclassmid.iValue) + "'";
                inclassbid.DataBind (sql2,true,iItemType.ItemIsString,"0");

            }
        }

        /// <summary>
        /// Button ids not listed are ignored; Run jumps to the page number held in btn.PageIndex.
        /// </summary>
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
                    iReport1.toGotoPage(btn.PageIndex);
                    break;
            }
        }
        protected void inclasshid_SelectedIndexChanged(object sender, EventArgs e)
        {
            string sql3 = "select classmname,classmid from assclassm where classhid = '" + SqlText(inclasshid.iValue) + "'";
            inclassmid.DataBind(sql3, true, iItemType.ItemIsString, "0");

            // Runs after inclassmid is rebound, so the middle value used here is the newly loaded
            // one; swapping the two binds would filter with the previous selection.
            string sql4 = "select classbname,classbid from assclassb where classhid = '" + SqlText(inclasshid.iValue) + "' and classmid = '" + SqlText(inclassmid.iValue) + "'";
            inclassbid.DataBind(sql4, true, iItemType.ItemIsString, "0");
        }
        /// <summary>
        /// Only the last list depends on the middle one, so the top list is left untouched.
        /// </summary>
        protected void inclassmid_SelectedIndexChanged(object sender, EventArgs e)
        {
            string sql5 = "select classbname,classbid from assclassb where classhid = '" + SqlText(inclasshid.iValue) + "' and classmid = '" + SqlText(inclassmid.iValue) + "'";
            inclassbid.DataBind(sql5, true, iItemType.ItemIsString, "0");
        }
    }
}
