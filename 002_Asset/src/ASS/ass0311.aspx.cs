/*
 * Runs a filterable, paged report page. On first load it links the toolbar to the report, names
 * the filter controls that make up the report's query condition, and fills the drop-down lists
 * from lookup queries. Toolbar clicks are passed on to the report's query, export and paging
 * actions. The three class lists cascade: the middle list is filtered by the top list, and the
 * bottom list by both, so a change higher up rebinds the lists below it.
 */
using System;
using System.Web.UI;
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;

namespace ASS
{
    public partial class ass0311 : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // This sits outside the IsPostBack check, so the toolbar is linked to the report on
            // every request, not only on first load.
            iReport1.LinkToolBar = btn;

            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ass0311";
                AccessRight.SetUserRight(btn);

                iReport1.DataContainer = "InputTable";
                // The entries match IDs of this page's filter controls, including the hidden
                // compid and the meansid/endmeansid text boxes.
                iReport1.QueryCondition = "compid,classhid,classmid,classbid,deptid,codeasc,meansid,endmeansid,";
                compid.iValue = Belneren.Web.Business.Business.Compid;

                string queryString1 = "select classhname,classhid from assclassh";
                classhid.DataBind(queryString1, true, Belneren.Web.iItemType.ItemIsString, "0");

                // The order of binding matters here: this query reads the top list's value just
                // after it was bound, and the bottom list's query then reads this list's value.
                string queryString2 = "select classmname,classmid from assclassm where classhid = '" + SqlQuote(classhid.iValue) + "'";
                classmid.DataBind(queryString2, true, Belneren.Web.iItemType.ItemIsString, "0");

                string queryString3 = "select classbname,classbid from assclassb where classhid = '" + SqlQuote(classhid.iValue) + "' and classmid = '" + SqlQuote(classmid.iValue) + "'";
                classbid.DataBind(queryString3, true, Belneren.Web.iItemType.ItemIsString, "0");

                // This expects the session to hold compid; calling ToString on a missing entry
                // throws.
                string queryString4 = "select name,deptid from dept where compid = '" + SqlQuote(Session["compid"].ToString()) + "'";
                deptid.DataBind(queryString4, true, Belneren.Web.iItemType.ItemIsString, "0");

                string queryString6 = "select othername,code from apcodeb where otherid = 'ASC'";
                codeasc.DataBind(queryString6, true, Belneren.Web.iItemType.ItemIsString, "0");

            }
        }

        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            // Button IDs that are not listed here do nothing. For Run, the report jumps to the
            // toolbar's PageIndex.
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
                    iReport1.toGotoPage(btn.PageIndex);
                    break;
            }
        }
        /// <summary>
        /// The middle list is rebound first, so the bottom list's query uses the middle list's new
        /// value rather than the old one.
        /// </summary>
        protected void classhid_SelectedIndexChanged(object sender, EventArgs e)
        {
            string queryString2 = "select classmname,classmid from assclassm where classhid = '" + SqlQuote(classhid.iValue) + "'";
            classmid.DataBind(queryString2, true, Belneren.Web.iItemType.ItemIsString, "0");

            string queryString3 = "select classbname,classbid from assclassb where classhid = '" + SqlQuote(classhid.iValue) + "' and classmid = '" + SqlQuote(classmid.iValue) + "'";

            classbid.DataBind(queryString3, true, Belneren.Web.iItemType.ItemIsString, "0");
        }

        /// <summary>
        /// Only the bottom list depends on the middle one, so the top list is left alone.
        /// </summary>
        protected void classmid_SelectedIndexChanged(object sender, EventArgs e)
        {
            string queryString3 = "select classbname,classbid from assclassb where classhid = '" + SqlQuote(classhid.iValue) + "' and classmid = '" + SqlQuote(classmid.iValue) + "'";

            classbid.DataBind(queryString3, true, Belneren.Web.iItemType.ItemIsString, "0");
        }

        private static string SqlQuote(string value)
        {
            // Doubles each single quote, so O'Neil becomes O''Neil inside a quoted SQL literal. A
            // null value is returned as null, and string concatenation then inserts it as empty
            // text.
            return value == null ? null : value.Replace("'", "''");
        }

    }
}
