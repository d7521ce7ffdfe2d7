/*
 * Links a report control to its toolbar, and on first load sets the toolbar's data schema and user
 * rights, the report's filter controls and company id, and fills the class dropdown from
 * assclassh. Toolbar clicks are sent by ButtonID to the report's query, export and paging methods.
 */
using System;

using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;

namespace Asset
{
    public partial class ClassReportPage : System.Web.UI.Page 
    {
        /// <summary>
        /// The toolbar link is set outside the IsPostBack check, so it is in place on every
        /// request, including the postback that raises the click handler.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {
            // 在这里放置用户代码以初始化页面
            this.iReport1.LinkToolBar = this.btn;

            if (!Page.IsPostBack)
            {
                this.btn.DataSchema = "ass0307";
                AccessRight.SetUserRight(this.btn);

                this.iReport1.DataContainer = "InputTable";
                // The comma-separated names match the filter controls declared on this page, from
                // compid through inmeansname, and end with a trailing comma.
                this.iReport1.QueryCondition = "compid,inclasshid,begmeansid,endmeansid,inmeansname,";
                compid.iValue = Belneren.Web.Business.Business.Compid;

                // The query selects the class name first and the class id second, for binding into
                // the dropdown.
                string otherSql = "select classhname,classhid from assclassh";

                this.inclasshid.DataBind(otherSql, true, iItemType.ItemIsString, "0");
            }
        }

        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            // Any ButtonID not matched below falls through and does nothing.
            switch (this.btn.ButtonID)
            {
                case iButtonID.Query:
                    this.iReport1.QueryAction();
                    break;
                case iButtonID.ExportExcel:
                    this.iReport1.ExportAction();
                    break;
                case iButtonID.FirstPage:
                    this.iReport1.toFirstPage();
                    break;
                case iButtonID.PreviousPage:
                    this.iReport1.toPreviousPage();
                    break;
                case iButtonID.NextPage:
                    this.iReport1.toNextPage();
                    break;
                case iButtonID.LastPage:
                    this.iReport1.toLastPage();
                    break;
                case iButtonID.Run:
                    // Run jumps to the page number the toolbar holds in PageIndex.
                    this.iReport1.toGotoPage(this.btn.PageIndex);
                    break;
            }
        }
    }
}
