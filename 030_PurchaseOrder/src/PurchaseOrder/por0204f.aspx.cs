/*
 * Edits a porexportbkb record: its header lives in Panel1 and its lines in Grid1, and the toolbar
 * btn queries and saves under schema por0204f. The first request sets defaults, a provisional PB
 * number, a shipment list from porexporth, the tax code and the tax rate. Unless npg is newload,
 * it then loads the record and rebinds the shipment list for the loaded customer. inport_Click
 * imports a chosen shipment's lines through sp_por0204, but only once the header is saved, and
 * redirects so BindGrid reloads. A customer change rebuilds the shipment list, and an add-mode
 * save draws a fresh number first.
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
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using System.Text;
using Belneren.Web.Business;

namespace PurchaseOrder
{
    public class por0204f : System.Web.UI.Page
    {
        /// <summary>
        /// Holds the detail query that BindGrid rebuilds on each call; Page_Load and inport_Click
        /// use locals of the same name that hide it.
        /// </summary>
        private string SqlStr;

        protected sMasterFormToolBar btn;
        protected ScriptManager ScriptManager1;
        protected iPanel Panel1;
        protected iHtmlInputHidden compid;
        protected iHtmlInputHidden ordid;
        protected iHtmlInputHidden codetx;
        protected iHtmlInputHidden taxrate;
        protected iHtmlInputHidden taxval;
        protected iHtmlInputHidden credit;
        protected iHtmlInputHidden scredit;
        protected iHtmlInputHidden closed;
        protected iSelectDate ddate;
        protected iTextBox hid;
        protected iDropDownInput custid;
        protected UpdatePanel upexhid;
        protected iDropDownList exhid;
        protected Button inport;
        protected iTextBoxNumeric amt;
        protected iTextBox memo;
        protected iPanel iEditGridView_HiddenPanel;
        protected iTextBox compid_GridViewEdit;
        protected iTextBox exhid_GridViewEdit;
        protected iTextBox hid_GridViewEdit;
        protected iTextBoxNumeric bodyno_GridViewEdit;
        protected iDropDownInput exbodyno_GridViewEdit;
        protected iDropDownInput productid_GridViewEdit;
        protected iDropDownInput spec_GridViewEdit;
        protected iDropDownInput codecol_GridViewEdit;
        protected iDropDownInput codeuni_GridViewEdit;
        protected iDropDownInput stkid_GridViewEdit;
        protected iTextBoxNumeric outnum_GridViewEdit;
        protected iTextBoxNumeric qty_GridViewEdit;
        protected iTextBoxNumeric oqty_GridViewEdit;
        protected iTextBoxNumeric uniprice_GridViewEdit;
        protected iTextBox amt_GridViewEdit;
        protected iPanel iEditGridView_ParentRequest;
        protected iTextBox compid_ParentKey;
        protected iTextBox hid_ParentKey;
        protected iTextBox exhid_ParentKey;
        protected UpdatePanel iEditGridView_UpdatePanel1;
        protected iEditGridView Grid1;
        protected Button QueryBtn;

        /// <summary>
        /// Each ' becomes '' so the value fits inside a quoted SQL literal, and null stays null.
        /// </summary>
        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // Runs on every request, so the grid's labels, buttons and client handlers are set
            // before any event handler fires.
            iEditGridView_HiddenPanel.Attributes["style"] = "display:none";
            iEditGridView_ParentRequest.Attributes["style"] = "display:none";
            Grid1.Columns[0].HeaderText = iMessage.GetString("btn_Del");
            Grid1.Attributes["bordercolor"] = "#666666";
            Grid1.ButtonItemLayOut.AllowAddNew = true;
            Grid1.ButtonItemLayOut.AddButtonText = iMessage.GetString("btn_New");
            Grid1.ButtonItemLayOut.AllowDelete = true;
            Grid1.ButtonItemLayOut.DelButtonText = iMessage.GetString("btn_Del");
            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()";
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()";

            btn.DataContainer = Panel1;

            if (!IsPostBack)
            {
                btn.DataSchema = "por0204f";
                compid.iValue = Business.Compid;
                ddate.iValue = iDateFunctions.Today();
                // The PB number is computed here only for display; the counter is advanced in
                // btn_ToolBarClick.
                iAutoID autohid = new iAutoID();
                autohid.Hid = "PB";
                autohid.Pgid = btn.ProgramID;
                autohid.inDate = ddate.iValue;
                hid.iValue = iAutoID.GetAutoID(autohid).AutoID;
                custid.DataSchema = "por0204f";
                custid.FieldID = "custid";
                // The grid's editor dropdowns use schema por0204bg, and each is paired below with
                // the field it fills.
                exbodyno_GridViewEdit.DataSchema = "por0204bg";
                productid_GridViewEdit.DataSchema = "por0204bg";
                spec_GridViewEdit.DataSchema = "por0204bg";
                codecol_GridViewEdit.DataSchema = "por0204bg";
                codeuni_GridViewEdit.DataSchema = "por0204bg";
                stkid_GridViewEdit.DataSchema = "por0204bg";
                exbodyno_GridViewEdit.FieldID = "exbodyno";
                productid_GridViewEdit.FieldID = "productid";
                spec_GridViewEdit.FieldID = "spec";
                codecol_GridViewEdit.FieldID = "codecol";
                codeuni_GridViewEdit.FieldID = "codeuni";
                stkid_GridViewEdit.FieldID = "stkid";

                // The item text joins hid with its ddate in parentheses through SQL ||, and the
                // item value is hid. This first bind is replaced once a customer is known.
                string SqlstrexpohidF = "select hid||'('||ddate||')' as hname,hid  from porexporth where custid=''";
                exhid.DataBind(SqlstrexpohidF, true, iItemType.ItemIsString, "0");

                // codetx is taken from pororderh and is assigned only when the result is not
                // DBNull.
                BaseDataProvider provider = DbSelector.GetDbClass();
                string SqlStr = "select codetx from pororderh where compid = '" + SqlEscape(compid.iValue) + "' and hid = ''";
                object obj = provider.ExecuteScalar(SqlStr);
                if (!(obj is System.DBNull))
                {
                    codetx.iValue = (string)obj;
                }
                obj = null;
                provider.Dispose();

                BaseDataProvider providerTAX = DbSelector.GetDbClass();
                // taxrad from comp is converted to a decimal and stored as text in the hidden
                // taxrate field.
                string SqlStrTAX = "select taxrad from comp where compid = '" + SqlEscape(compid.iValue) + "'";
                object objtax = providerTAX.ExecuteScalar(SqlStrTAX);
                if (!(objtax is System.DBNull))
                {
                    taxrate.iValue = Convert.ToDecimal(objtax).ToString();
                }
                objtax = null;
                providerTAX.Dispose();

                // scredit and closed start at 0.
                scredit.iValue = "0";
                closed.iValue = "0";

                if (Request.QueryString["npg"] != "newload")
                {
                    // QueryAction comes first, so the customer name and shipment list below use
                    // the custid it leaves.
                    btn.QueryAction();

                    BaseDataProvider provider1 = DbSelector.GetDbClass();

                    // The outer coalesce yields an empty string when no customer matches, so
                    // ToString has a value.
                    string SqlStrcustF = "select coalesce((select shortname from cust where custid='" + SqlEscape(custid.iValue) + "'),'')";
                    custid.Text = (provider1.ExecuteScalar(SqlStrcustF)).ToString();

                    string SqlStrexpohidF = "select hid||'('||ddate||')' as hname,hid  from porexporth where custid='" + SqlEscape(custid.iValue) + "'";
                    exhid.DataBind(SqlStrexpohidF, true, iItemType.ItemIsString, "0");

                    provider1.Disconnect();

                }

                // BindGrid runs on the first request in both modes.
                BindGrid();
            }
        }
        /// <summary>
        /// Loads the porexportbkb lines for the compid and hid in the query string, joining
        /// product, spec, COL and UNI code names and the minstock name. With no rows it binds one
        /// blank, hidden row marked RowState.Add, built from the empty view's columns, so the grid
        /// still has a row.
        /// </summary>
        private void BindGrid()
        {
            SqlStr = " select porexportbkb.*  ,products.productname as  products_productname,spec.specname as  spec_specname,u1.othername as  u1_othername,apcodeb.othername as  apcodeb_othername,minstock.stkname as  minstock_stkname";
            SqlStr = SqlStr + " from porexportbkb";
            SqlStr = SqlStr + " left join products on products.productid = porexportbkb.productid   Left Join spec on spec.specid=porexportbkb.spec  Left Join apcodeb u1 on u1.code=porexportbkb.codecol and u1.otherid = 'COL'  Left Join apcodeb on apcodeb.code=porexportbkb.codeuni and apcodeb.otherid = 'UNI'  Left Join minstock on minstock.stkid=porexportbkb.stkid";
            SqlStr += " where porexportbkb.compid='" + SqlEscape(Request.QueryString["compid"]) + "' and porexportbkb.hid='" + SqlEscape(Request.QueryString["hid"]) + "'";

            BaseDataProvider provider = DbSelector.GetDbClass();
            DataView dv = provider.GetDataView(SqlStr);
            if (dv.Count > 0)
            {
                Grid1.DataSource = dv;
                Grid1.DataBind();
            }
            else
            {
                DataTable cloneTable = dv.ToTable();
                cloneTable.Rows.Add(cloneTable.NewRow());
                Grid1.DataSource = cloneTable;
                Grid1.DataBind();
                Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";
                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
                Grid1.Rows[0].Attributes["style"] = "display:none";
                cloneTable.Dispose();
            }
            Grid1.iUpdatePanel = iEditGridView_UpdatePanel1;
            Grid1.RegisterScript();
            provider.Disconnect();
            provider.Dispose();
            dv.Dispose();
        }
        /// <summary>
        /// Only an add-mode Save draws and records a new PB number; hid is filled before
        /// btn.BtnClick, so the save uses that number.
        /// </summary>
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // 新增存檔時取號並回填(同 por0205f), 下一張單據才拿到下一個號碼
            if (btn.PgMode == PageMode.Add && btn.ButtonID == iButtonID.Save)
            {
                iAutoID autohid = new iAutoID();
                autohid.Hid = "PB";
                autohid.Pgid = btn.ProgramID;
                autohid.inDate = ddate.iValue;
                hid.iValue = iAutoID.GetAutoID(autohid).AutoID;
                iAutoID.UpddateHid(autohid);
            }
            btn.BtnClick();
        }

        /// <summary>
        /// Rebinds the lines by the query-string keys, leaving the header untouched.
        /// </summary>
        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            BindGrid();
        }

        /// <summary>
        /// Checks run in a fixed order: first that the header row exists, then that a shipment is
        /// chosen. Only then is sp_por0204 called with compid, the shipment number and hid, and the
        /// page redirects to itself with compid and hid in the query string so BindGrid shows the
        /// imported lines.
        /// </summary>
        protected void inport_Click(object sender, EventArgs e)
        {
            // count(*) is cast with ::int because the (int) unboxing below needs the boxed result
            // to be exactly an int.
            string SqlStr0 = "select count( * )::int from porexportbkh where hid='" + SqlEscape(hid.iValue) + "' and compid='" + SqlEscape(compid.iValue) + "'";
            BaseDataProvider provider0 = DbSelector.GetDbClass();
            if ((int)provider0.ExecuteScalar(SqlStr0) > 0)
            {
                if ( exhid.iValue != "")
                {
                    string SqlStr = "select sp_por0204('" + SqlEscape(compid.iValue) + "','" + SqlEscape(exhid.iValue) + "','" + SqlEscape(hid.iValue) + "')";
                    provider0.ExecuteSQL(SqlStr);

                    string url = "../PurchaseOrder/por0204f.aspx?compid=" + compid.iValue + "&hid=" + hid.iValue;
                    Response.Redirect(url);
                }
                else
                {
                    // With no shipment picked, nothing is imported and the message asks for a
                    // shipment number.
                    btn.MsgBox("請選擇出貨單號");
                }
            }
            else
            {
                // Without a saved header, nothing is imported and the message asks to save it
                // first.
                btn.MsgBox("請先保存頭檔");
            }


            provider0.Disconnect();
        }

        /// <summary>
        /// Rebuilds the shipment list for the newly picked customer, passing an empty string as the
        /// last DataBind argument where the first load passes 0.
        /// </summary>
        protected void custid_OnSelectedChange(object sender, EventArgs e)
        {
            string SqlStrexpohid = "select hid||'('||ddate||')' as hname,hid  from porexporth where custid='" + SqlEscape(custid.iValue) + "'";
            exhid.DataBind(SqlStrexpohid, true, iItemType.ItemIsString, "");
        }
    }
}
