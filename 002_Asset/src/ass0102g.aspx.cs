/*
 * Searches the assmeans table by the filter inputs and shows the matches in Grid1. GetSql turns
 * the inputs into one SELECT and stores it in the SqlStr field. Every toolbar click and every grid
 * page change calls GetSql again before using SqlStr, because page fields are not kept between
 * requests. Choosing a classhid or classmid value rebuilds the parameters of the lower class
 * drop-downs, so their choices follow the level above.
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
    public class ass0102g : Page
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
        /// Set only by GetSql during the current request; it stays null until GetSql has run.
        /// </summary>
        private string SqlStr;
        /// <summary>
        /// The grid border is set on every request. The toolbar schema is set only on the first
        /// load, and the class handlers read it back on later postbacks.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            Grid1.Attributes["bordercolor"] = "#666666";
            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0102g";
                btn.IsDisplay = false;
            }
        }

        /// <summary>
        /// The filter inputs are read again, so the new page comes from the same query as the rows
        /// already shown.
        /// </summary>
        protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
        {
            GetSql();
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid( SqlStr );
        }

        /// <summary>
        /// Each non-empty input adds one condition ending in ' and '. The company condition goes
        /// last with no suffix, so the WHERE clause never ends in a dangling and. Typed values pass
        /// through SqlQuote before they are put between quotes.
        /// </summary>
        private void GetSql()
        {
            string sqlwhere = "";
            // 固定資產類別
            if (classhid.iValue != "")
            {
                sqlwhere = sqlwhere + " assmeans.classhid='" + SqlQuote(classhid.iValue) + "' and ";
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
                // At most one of three branches applies. End only gives <=, start only gives >=,
                // and both give between. For example, A001 and A100 give meansid between 'A001'
                // and 'A100'. Both empty adds nothing.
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
                // The value is wrapped in % wildcards, so desk matches any meansname containing
                // desk.
                sqlwhere = sqlwhere + "assmeans.meansname like '%" + SqlQuote(meansname.iValue) + "%' and ";
            }

            sqlwhere = sqlwhere + sqlwhere;
            string basesqlwhere = "";
            // The company value comes from Business.Compid, not from the page's compid hidden
            // field, and it is not passed through SqlQuote.
            basesqlwhere = basesqlwhere + "assmeans.compid='" + Business.Compid + "' and ";
            // Cuts the five trailing characters ' and ', so assmeans.compid='01' and becomes
            // assmeans.compid='01'.
            basesqlwhere = basesqlwhere.Substring(0, basesqlwhere.Length - 5);
            // Any optional conditions already end in ' and ', so the company condition can follow
            // them directly.
            if (sqlwhere != "")
            {
                sqlwhere = " where " + sqlwhere + basesqlwhere;
            }
            else
            {
                sqlwhere = " where " + basesqlwhere;
            }
            // hpstr is joined with the SQL || operator. For example, compid 01 and meansid A001
            // give compid=01&meansid=A001.
            SqlStr = " select assmeans.*  ,'compid='||assmeans.compid||'&meansid='||assmeans.meansid as hpstr  from assmeans " + sqlwhere;
        }

        /// <summary>
        /// Doubles each single quote so the value stays inside its SQL literal, for example a'b
        /// becomes a''b. A null value becomes an empty string.
        /// </summary>
        private static string SqlQuote(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        /// <summary>
        /// GetSql runs before the switch, so both the query and the delete use the current filter
        /// inputs.
        /// </summary>
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            GetSql();
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    BaseDataProvider provider = DbSelector.GetDbClass();
                    DataView view = provider.GetDataView( SqlStr );
                    if (view.Count == 0)
                    {
                        // When nothing matches, a message is shown and null is bound, so rows from
                        // an earlier search are cleared.
                        btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // Goes back to the first page, because the new result may have fewer pages
                        // than the index left from earlier paging.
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
        /// Both lower drop-downs use the toolbar's schema and get their parent keys as parameters;
        /// classhid 1 gives &amp;classhid=1. classbid also receives the current classmid value,
        /// which may still hold the earlier choice.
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
        /// Only classbid depends on classmid, so only its parameters are rebuilt, using both parent
        /// values.
        /// </summary>
        protected void classmid_OnSelectedChange(object sender, EventArgs e)
        {
            classbid.DataSchema = btn.DataSchema;
            classbid.FieldID = "classbid";
            classbid.Parameters = "&classhid=" + classhid.iValue + "&classmid=" + classmid.iValue;
        }
    }
}
