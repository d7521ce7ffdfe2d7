/*
 * Lists products in a grid, filtered by an optional product ID range, an optional codequo value
 * and, in every query, the current company. GetSql builds the SQL text from the filter controls
 * and stores it in the SqlStr field. The Query button runs that text once and binds page 0. Paging
 * reruns GetSql and rebinds through Grid1.BindGrid, and ConfirmDel hands the same text to the
 * toolbar's delete action.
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
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using System.Data.SqlClient; 

namespace PurchaseOrder
{
    public class ProductQueryPage : System.Web.UI.Page
    {
        protected sMasterGridToolBar btn;
        protected iTextBox productid;
        protected iTextBox endproductid;
        protected iDropDownInput codequo;
        protected iHtmlInputHidden compid;
        protected iDataGrid Grid1;

        /// <summary>
        /// GetSql rebuilds this field before each use; its value is not carried across postbacks.
        /// </summary>
        private string SqlStr;


        protected void Page_Load(object sender, EventArgs e)
        {
            // This is set on every request, while codequo copies it only on the first load.
            btn.DataSchema = "por0101g";
            Grid1.Attributes["bordercolor"] = "#666666";

            if (!Page.IsPostBack)
            {
                compid.iValue = Business.Compid;
                btn.IsDisplay = false;
                codequo.DataSchema = btn.DataSchema;
                codequo.FieldID = "codequo";
            }
        }

        protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
        {
            // GetSql runs first so the new page is read with the filters currently in the boxes.
            GetSql();
            Grid1.CurrentPageIndex = e.NewPageIndex;
            Grid1.BindGrid(SqlStr);
        }

        /// <summary>
        /// Doubles single quotes so a value can sit inside a quoted literal, e.g. O'Neil becomes
        /// O''Neil; null is returned as null.
        /// </summary>
        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        private void GetSql()
        {
            #region 設定查詢條件
            string SqlWhere = "";

            // The range is open-ended: an end value alone gives <=, a start value alone gives >=,
            // both give between, and neither adds nothing.
            if (endproductid.iValue != "" && productid.iValue == "")
            {
                SqlWhere += "products.productid <= '" + SqlEscape(endproductid.iValue) + "' and ";
            }
            else if (endproductid.iValue == "" && productid.iValue != "")
            {
                SqlWhere += "products.productid >= '" + SqlEscape(productid.iValue) + "' and ";
            }
            else if (endproductid.iValue != "" && productid.iValue != "")
            {
                SqlWhere += "products.productid between '" + SqlEscape(productid.iValue) + "' and '" + SqlEscape(endproductid.iValue) + "' and ";
            }

            if (codequo.iValue != "")
            {
                SqlWhere += "products.codequo='" + SqlEscape(codequo.iValue) + "' and ";
            }

            string SqlWhere2 = "";

            SqlWhere2 += "products.compid='" + SqlEscape(Business.Compid) + "' and ";
            // This cuts the trailing " and " (five characters), leaving products.compid='C1'.
            SqlWhere2 = SqlWhere2.Substring(0, SqlWhere2.Length - 5);

            // For example, start A01 alone yields " where products.productid >= 'A01' and
            // products.compid='C1'"; with no filters only the company test remains.
            if (SqlWhere != "")
            {
                SqlWhere = " where " + SqlWhere + SqlWhere2;
            }
            else
            {
                SqlWhere = " where " + SqlWhere2;
            }
            #endregion

            // hpstr joins text with ||, so productid A01 and compid C1 give
            // productid=A01&compid=C1.
            SqlStr =  " select products.*  ,apcodeb.othername as apcodeb_othername,'productid='||products.productid||'&compid='||products.compid as hpstr";
            SqlStr += " from products";
            SqlStr += " left join apcodeb on apcodeb.code=products.codequo and otherid='quo'";
            SqlStr += SqlWhere;
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
           GetSql();
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    BaseDataProvider dp = DbSelector.GetDbClass();
                    DataView DV = dp.GetDataView(SqlStr);
                    // An empty result shows a message and clears the grid, so rows from an earlier
                    // query do not stay on screen.
                    if (DV.Count == 0)
                    {
                        btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // The grid goes back to page 0 because a new result may have fewer pages
                        // than the page being viewed.
                        Grid1.CurrentPageIndex = 0;
                        Grid1.DataSource = DV;
                        Grid1.DataBind();
                    }
                    dp.Disconnect();
                    break;

                case iButtonID.ConfirmDel:
                    // The delete action receives the freshly built SqlStr along with the grid.
                    btn.DeleteAction(Grid1, SqlStr);
                    break;

                default:
                    break;
            }
        }
    }
}
