/*
 * Runs a paged asset report filtered by company, class hierarchy, department, ASC code and an
 * asset-id range. The query, export and paging buttons are forwarded to iReport1, which reads its
 * filters from the controls named in QueryCondition inside InputTable. The three class pickers
 * form a cascade: each selection change rewrites the Parameters of the lower pickers so their
 * choices are narrowed by the levels above.
 */
using System;
using System.Linq;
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
    public partial class ClassCascadePage : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // The report is linked to the toolbar on every request, postbacks included, because
            // the toolbar handler below drives it.
            iReport1.LinkToolBar = btn;

            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0302";
                AccessRight.SetUserRight(btn);

                iReport1.DataContainer = "InputTable";
                // The control ids listed here, each ending in a comma, name the filter fields the
                // report reads.
                iReport1.QueryCondition = "compid,inclasshid,inclassmid,inclassbid,indeptid,incodeasc,begmeansid,endmeansid,";
                compid.iValue = Belneren.Web.Business.Business.Compid;
                inclasshid.DataSchema = "ass0302";
                inclasshid.FieldID = "inclasshid";
                inclasshid.Parameters = "&apfieldtablename=apfieldquery";
                inclassmid.DataSchema = "ass0302";
                inclassmid.FieldID = "inclassmid";
                inclassmid.Parameters = "&apfieldtablename=apfieldquery";
                inclassbid.DataSchema = "ass0302";
                inclassbid.FieldID = "inclassbid";
                inclassbid.Parameters = "&apfieldtablename=apfieldquery";

                // Unlike the other pages' department lists, this one is not filtered by company.
                string deptid_sql = "select name,deptid from dept";
                this.indeptid.DataBind(deptid_sql, true, iItemType.ItemIsString, "0");
                string incodeasc_sql = "select othername,code from apcodeb where otherid='ASC'";
                this.incodeasc.DataBind(incodeasc_sql, true, iItemType.ItemIsString, "0");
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
                // Run jumps to the page number held in the toolbar's PageIndex.
                case iButtonID.Run: iReport1.toGotoPage(btn.PageIndex); break;
            }
        }

        protected void inclasshid_OnSelectedChange(object sender, EventArgs e)
        {

            inclassmid.DataSchema = "ass0302";
            inclassmid.FieldID = "inclassmid";
            // A new top class narrows both lower pickers to that class; selecting A1 adds
            // &inclasshid=A1 to each. Any middle class chosen earlier is no longer passed to the
            // bottom picker.
            inclassmid.Parameters = "&apfieldtablename=apfieldquery&inclasshid=" + inclasshid.iValue;
            inclassbid.DataSchema = "ass0302";
            inclassbid.FieldID = "inclassbid";
            inclassbid.Parameters = "&apfieldtablename=apfieldquery&inclasshid=" + inclasshid.iValue;
        }
        protected void inclassmid_OnSelectedChange(object sender, EventArgs e)
        {
            inclassbid.DataSchema = "ass0302";
            inclassbid.FieldID = "inclassbid";
            // The bottom picker is narrowed by both the top and the middle selection.
            inclassbid.Parameters = "&apfieldtablename=apfieldquery&inclasshid=" + inclasshid.iValue + "&inclassmid=" + inclassmid.iValue;
        }
    }
}
