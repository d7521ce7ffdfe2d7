/*
 * Backs a master-form page whose toolbar control btn drives loading, querying and saving of one
 * record held in Panel1. On first load it fills the codent and hid dropdowns from lookup tables,
 * and presets the hidden company id and a set of column-name text boxes. It then runs a query,
 * unless the query string marks a freshly opened page. When saving in add mode, it first counts
 * incset rows for the chosen hid and company, and stops with a message if one exists. Changing
 * codent refills hid with only the matching entries.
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
using Belneren.Web.UI;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;

namespace INC
{
    public partial class INC010104f : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // These two settings sit outside the IsPostBack check, so they are applied on every
            // request, postbacks included.
            btn.DataContainer = Panel1;
            btn.IsDisplay = false;

            if (!IsPostBack)
            {
                btn.DataSchema = "INC010104f";

                AccessRight.SetUserRight(btn);

                string SqlStr = "select othername,code from apcodeb where otherid='nt'";
                codent.DataBind(SqlStr, true, iItemType.ItemIsString);

                string sqlstr = "select name,hid from apsetidh";
                hid.DataBind(sqlstr, true, iItemType.ItemIsString);

                compid.iValue = Belneren.Web.Business.Business.Compid;
                hidname.iValue = "hid";
                custidname.iValue = "custid";
                ddatename.iValue = "ddate";
                proidname.iValue = "productid";
                unipname.iValue = "uniprice";
                qtyname.iValue = "qty";
                amtname.iValue = "amt";
                taxvalname.iValue = "taxvalue";
                creditname.iValue = "credit";
                closedname.iValue = "closed";
                salesname.iValue = "userid";
                screditname.iValue = "scredit";
                ncreditname.iValue = "ncredit";
                ordidname.iValue = "ordid";

                if (Request.QueryString["npg"] != "newload") //在這樣判斷是為了要先另開新頁面一定會執行一次的Page_Load
                {
                    btn.QueryAction();
                }
            }
        }
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            BaseDataProvider db = DbSelector.GetDbClass();
            // The duplicate check runs only for Save in add mode; edits and other buttons go
            // straight to BtnClick.
            if (btn.PgMode == PageMode.Add && btn.ButtonID == iButtonID.Save)
            {
                string sqlstr = "select count(*) from incset";
                sqlstr = sqlstr + " where hid='" + SqlText(hid.iValue) + "' ";
                sqlstr = sqlstr + " and compid='" + SqlText(compid.iValue) + "'";
                if (Convert.ToInt16(db.ExecuteScalar(sqlstr)) > 0)
                {
                    btn.MsgBox("紀錄已經存在");
                    // Returning here skips BtnClick, so nothing is saved when a matching record
                    // exists.
                    return;
                }
            }

            btn.BtnClick();
        }
        protected void codent_SelectedIndexChanged(object sender, EventArgs e)
        {
            string SqlStr = "select name,hid from apsetidh where codent = '" + SqlText(codent.iValue) + "'";
            hid.DataBind(SqlStr, true, iItemType.ItemIsString);
        }

        private static string SqlText(string value)
        {
            // Doubles each single quote so the value can sit inside a quoted SQL literal, for
            // example ab'c becomes ab''c; null is returned unchanged.
            return value == null ? null : value.Replace("'", "''");
        }
    }
}
