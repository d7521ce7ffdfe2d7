/*
 * Searches the assmeans table by the class, number-range and name inputs and shows the matches in
 * Grid1. GetSql builds one SELECT into the SqlStr field. Each toolbar click and grid page change
 * calls GetSql first, because the field is not carried between requests. Choosing a classhid or
 * classmid value points the lower class drop-downs at new parent keys, so their lists follow the
 * level above.
 */
using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace Asset
{
    public class ass0104g : Page
    {
        protected sMasterGridToolBar btn;
        protected iDropDownInput classhid;
        protected iDropDownInput classmid;
        protected iDropDownInput classbid;
        protected iTextBox meansid;
        protected iTextBox endmeansid;
        protected iTextBox meansname;
        protected iHtmlInputHidden compid;
        protected iDataGrid Grid1;

        /// <summary>
        /// Filled only by GetSql within the current request; it stays null before GetSql runs.
        /// </summary>
        private string SqlStr;

        /// <summary>
        /// The border colour is applied on every request. The schema, which the class handlers read
        /// on later postbacks, is set only on the first load.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            Grid1.Attributes["bordercolor"] = "#666666";
            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0104g";
                btn.IsDisplay = false;
            }
        }

        /// <summary>
        /// The query is rebuilt from the current inputs so the requested page matches the filter on
        /// screen.
        /// </summary>
        protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
        {
            GetSql();
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid( SqlStr );
        }

        /// <summary>
        /// Every non-empty input appends a condition ending in ' and '. The company condition is
        /// appended last without that suffix, so the clause ends cleanly. Typed values pass through
        /// SqlQuote before they are placed between quotes.
        /// </summary>
        private void GetSql()
        {
            string sqlwhere = "";
            // 固定資產類別
            if (classhid.iValue != "")
            {
                sqlwhere = sqlwhere + "assmeans.classhid='" + SqlQuote(classhid.iValue) + "' and ";
            }
            // 固定資產類別
            if (classmid.iValue != "")
            {
                sqlwhere = sqlwhere + "assmeans.classmid='" + SqlQuote(classmid.iValue) + "' and ";
            }
            // 固定資產類別
            if (classbid.iValue != "")
            {
                sqlwhere = sqlwhere + "assmeans.classbid='" + SqlQuote(classbid.iValue) + "' and ";
            }

            // 財產編號
            if (endmeansid.iValue != "" && meansid.iValue == "")
            {
                // Only one of the three range branches runs: end only gives <=, start only gives
                // >=, and both give between, such as between 'A001' and 'A100'. Both empty adds no
                // condition.
                sqlwhere = sqlwhere + "assmeans.meansid <= '" + SqlQuote(endmeansid.iValue) + "' and ";
            }
            else if (endmeansid.iValue == "" && meansid.iValue != "")
            {
                    sqlwhere = sqlwhere + "assmeans.meansid >= '" + SqlQuote(meansid.iValue) + "' and ";
            }
            else if (endmeansid.iValue != "" && meansid.iValue != "")
            {
               sqlwhere = sqlwhere + "assmeans.meansid between '" + SqlQuote(meansid.iValue) + "' and '" + SqlQuote(endmeansid.iValue) + "' and ";
            }

            // 財產名稱
            if (meansname.iValue != "")
            {
                // The % on each side makes this a substring match, so desk finds any meansname
                // containing desk.
                sqlwhere = sqlwhere + "assmeans.meansname like '%" + SqlQuote(meansname.iValue) + "%' and ";
            }

            sqlwhere = sqlwhere + sqlwhere;
            string basesqlwhere = "";
            // The company value is taken from Business.Compid and is inserted without SqlQuote.
            basesqlwhere = basesqlwhere + "assmeans.compid='" + Business.Compid + "' and ";
            // Removes the trailing ' and ', which is five characters, so assmeans.compid='01' and
            // becomes assmeans.compid='01'.
            basesqlwhere = basesqlwhere.Substring(0, basesqlwhere.Length - 5);
            // Optional conditions already end in ' and ', so the company condition is placed
            // directly after them.
            if (sqlwhere != "")
            {
                sqlwhere = " where " + sqlwhere + basesqlwhere;
            }
            else
            {
                sqlwhere = " where " + basesqlwhere;
            }
            // hpstr concatenates the keys with ||. For example, compid 01 and meansid A001 give
            // compid=01&meansid=A001.
            SqlStr = " select assmeans.*  ,'compid='||assmeans.compid||'&meansid='||assmeans.meansid as hpstr  from assmeans " + sqlwhere;
        }

        /// <summary>
        /// Doubles single quotes so that a'b becomes a''b. A null value becomes an empty string.
        /// </summary>
        private static string SqlQuote(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        /// <summary>
        /// The SQL is rebuilt before the switch, so the query and the delete both reflect the
        /// current inputs.
        /// </summary>
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            GetSql();
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    BaseDataProvider provider = DbSelector.GetDbClass();
                    DataView view = provider.GetDataView(SqlStr);
                    if (view.Count == 0)
                    {
                        // With no match, a message is shown and null is bound, which clears any
                        // rows from an earlier search.
                        btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // Returns to the first page, since the new result may have fewer pages
                        // than the old page index.
                        Grid1.CurrentPageIndex = 0;
                        Grid1.DataSource = view;
                        Grid1.DataBind();
                    }
                    provider.Disconnect();
                    break;

                case iButtonID.ConfirmDel:
                    btn.DeleteAction(Grid1, SqlStr);
                    break;
            }
        }
        /// <summary>
        /// Both lower drop-downs share the toolbar schema, and classhid 1 becomes the parameter
        /// &amp;classhid=1. classbid also gets the current classmid value, which may still be the
        /// earlier selection.
        /// </summary>
        protected void classhid_OnSelectedChange(object sender, EventArgs e)
        {
            classmid.DataSchema = btn.DataSchema;
            classmid.FieldID = "classmid";
            classmid.Parameters = "&classhid=" + classhid.iValue;

            classbid.DataSchema = btn.DataSchema;
            classbid.FieldID = "classbid";
            classbid.Parameters = "&classhid=" + classhid.iValue + "&classmid=" + classmid.iValue;
        }

        /// <summary>
        /// Only classbid hangs below classmid, so only its parameters are rebuilt, using both
        /// parent keys.
        /// </summary>
        protected void classmid_OnSelectedChange(object sender, EventArgs e)
        {
            classbid.DataSchema = btn.DataSchema;
            classbid.FieldID = "classbid";
            classbid.Parameters = "&classhid=" + classhid.iValue + "&classmid=" + classmid.iValue;
        }
    }
}
