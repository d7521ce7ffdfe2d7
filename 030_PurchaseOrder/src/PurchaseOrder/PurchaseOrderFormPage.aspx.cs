/*
 * Edits one header record (company, date, hid, customer, order, address, user and tax) in Panel1,
 * and its detail lines in the editable grid Grid1. On the first load, Page_Load fills defaults, a
 * provisional hid and the lookup schemas. It reloads the header unless npg=newload, then calls
 * BindGrid, which reads the detail lines for the compid and hid in the query string. Saving in Add
 * mode draws and commits a new hid before the toolbar saves. import_Click calls sp_por0203 for a
 * saved header, and custid_OnSelectedChange narrows the address and order pickers to the chosen
 * customer.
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

namespace PurchaseOrder
{
    public class PurchaseOrderFormPage : System.Web.UI.Page
    {
        protected sMasterFormToolBar btn;
        protected System.Web.UI.ScriptManager ScriptManager1;
        protected iPanel Panel1;
        protected iHtmlInputHidden compid;
        protected iHtmlInputHidden taxval;
        protected iHtmlInputHidden credit;
        protected iHtmlInputHidden scredit;
        protected iHtmlInputHidden closed;
        protected iSelectDate ddate;
        protected iTextBox hid;
        protected iDropDownInput custid;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected iDropDownInput ordid;
        protected System.Web.UI.UpdatePanel ParentUpdatePanel;
        protected iDropDownInput addrid;
        protected iDropDownInput userid;
        protected iDropDownList codetx;
        protected iTextBoxNumeric taxrate;
        protected iTextBoxNumeric amt;
        protected System.Web.UI.WebControls.Button import;
        protected iTextBox memo;
        protected iPanel iEditGridView_HiddenPanel;
        protected iTextBox compid_GridViewEdit;
        protected iTextBox custid_GridViewEdit;
        protected iTextBox ddate_GridViewEdit;
        protected iTextBox hid_GridViewEdit;
        protected iDropDownInput bodyno_GridViewEdit;
        protected iDropDownInput ordid_GridViewEdit;
        protected iDropDownInput ordbodyno_GridViewEdit;
        protected iTextBox ordproductid_GridViewEdit;
        protected iDropDownInput productid_GridViewEdit;
        protected iTextBox spec_GridViewEdit;
        protected iDropDownInput machid_GridViewEdit;
        protected iDropDownInput codecol_GridViewEdit;
        protected iDropDownInput codeuni_GridViewEdit;
        protected iDropDownInput stkid_GridViewEdit;
        protected iTextBoxNumeric qty_GridViewEdit;
        protected iTextBoxNumeric jfnum_GridViewEdit;
        protected iTextBoxNumeric uniprice_GridViewEdit;
        protected iTextBoxNumeric amt_GridViewEdit;
        protected iCheckBox iszg_GridViewEdit;
        protected iCheckBox isjf_GridViewEdit;
        protected iTextBox memo_GridViewEdit;
        protected iPanel iEditGridView_ParentRequest;
        protected iTextBox compid_ParentKey;
        protected iTextBox ddate_ParentKey;
        protected iTextBox hid_ParentKey;
        protected iTextBox custid_ParentKey;
        protected System.Web.UI.UpdatePanel iEditGridView_UpdatePanel1;
        protected iEditGridView Grid1;
        protected System.Web.UI.WebControls.Button QueryBtn;

        /// <summary>
        /// BindGrid builds the detail-grid SQL into this field; import_Click and
        /// custid_OnSelectedChange declare their own local SqlStr instead.
        /// </summary>
        private string SqlStr;


        /// <summary>
        /// Doubles single quotes for quoted SQL literals, e.g. A'1 becomes A''1; null stays null.
        /// </summary>
        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            //Init the IEditGridView_HiddenPanel and IEditGridView_ParentRequestPanel
            iEditGridView_HiddenPanel.Attributes["style"] = "display:none";
            // The panels are hidden with an inline style, so their edit controls and parent keys
            // are rendered but not seen.
            iEditGridView_ParentRequest.Attributes["style"] = "display:none";
            //Init the Grid1
            Grid1.Columns[0].HeaderText  = iMessage.GetString("btn_Del");
            Grid1.Attributes["bordercolor"] = "#666666";
            // The add and delete buttons get localized captions and call the client functions
            // iEditGridView_AddNewRow and iEditGridView_DeleteRow.
            Grid1.ButtonItemLayOut.AllowAddNew = true;
            Grid1.ButtonItemLayOut.AddButtonText = iMessage.GetString("btn_New");
            Grid1.ButtonItemLayOut.AllowDelete = true;
            Grid1.ButtonItemLayOut.DelButtonText = iMessage.GetString("btn_Del");
            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()";
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()";
            // This is assigned outside the IsPostBack test, so it is also set for postback button
            // handlers.
            btn.DataContainer = Panel1;

            if (!Page.IsPostBack)
            {
                btn.DataSchema = "por0203f";
                compid.iValue = Business.Compid;

                //日期內定  
                ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.TW_Region);

                // This number is drawn only for display and is not committed with UpddateHid;
                // btn_ToolBarClick draws again on an Add-mode Save.
                iAutoID AutoID = new iAutoID();
                AutoID.Hid="PE";
                AutoID.Pgid=btn.ProgramID;
                AutoID.inDate=ddate.iValue;
                hid.iValue=iAutoID.GetAutoID(AutoID).AutoID;
                
                custid.DataSchema = "por0203f";
                custid.FieldID = "custid";
                ordid.DataSchema = "por0203f";
                ordid.FieldID = "ordid";

                addrid.DataSchema = "por0203f";
                addrid.FieldID = "addrid";

                //出口單身

                ordid_GridViewEdit.DataSchema = "por0203bg";
                ordid_GridViewEdit.FieldID = "ordid";

                ordbodyno_GridViewEdit.DataSchema = "por0203bg";
                ordbodyno_GridViewEdit.FieldID = "ordbodyno";

                productid_GridViewEdit.DataSchema = "por0203bg";
                productid_GridViewEdit.FieldID = "productid";


                machid_GridViewEdit.DataSchema = "por0203bg";
                machid_GridViewEdit.FieldID = "machid";

                codecol_GridViewEdit.DataSchema = "por0203bg";
                codecol_GridViewEdit.FieldID = "codecol";

                codeuni_GridViewEdit.DataSchema = "por0203bg";
                codeuni_GridViewEdit.FieldID = "codeuni";

                stkid_GridViewEdit.DataSchema = "por0203bg";
                stkid_GridViewEdit.FieldID = "stkid";





                // Each default below reads one column from the pororderh row with an empty hid for
                // this company, and copies it only when the result is not DBNull.
                BaseDataProvider dbu = DbSelector.GetDbClass();
                string SQLStru = "select addr from pororderh where hid='' and compid='" + SqlEscape(compid.iValue) + "'";
                object objAdu = dbu.ExecuteScalar(SQLStru);
                if (!(objAdu is DBNull))
                {
                    addrid.iValue = (string)objAdu;
                }
                objAdu = null;
                dbu.Dispose();

                userid.DataSchema="por0203f";
                userid.FieldID="userid";
                BaseDataProvider dbuser = DbSelector.GetDbClass();
                string SQLStrUser = "select userid from pororderh where compid = '" + SqlEscape(compid.iValue) + "' and hid = ''";
                object objUser = dbuser.ExecuteScalar(SQLStrUser);
                if (!(objUser is DBNull))
                {
                    userid.iValue = (string)objUser;
                }
                objUser = null;
                dbuser.Dispose();

                string SQLStrcodetx = "select othername,code from apcodeb where otherid='tx'";
                // The tax code list is filled from the apcodeb rows with otherid tx before a
                // default is picked from it.
                codetx.DataBind(SQLStrcodetx, false, iItemType.ItemIsString, "0");
                BaseDataProvider dbcodetx = DbSelector.GetDbClass();
                string SQLStrtx = "select codetx from pororderh where compid = '" + SqlEscape(compid.iValue) + "' and hid = ''";
                object objCodetx = dbcodetx.ExecuteScalar(SQLStrtx);
                if (!(objCodetx is DBNull))
                {
                    codetx.iValue = (string)objCodetx;
                }
                objCodetx = null;
                dbcodetx.Dispose();

                BaseDataProvider dbtxrate = DbSelector.GetDbClass();
                // The tax rate comes from the company's comp row and passes through decimal, e.g.
                // 5 becomes "5".
                string SQLStrtaxrate = "select taxrad from comp where compid = '" + SqlEscape(compid.iValue) + "'";
                object objTaxrate = dbtxrate.ExecuteScalar(SQLStrtaxrate);
                if (!(objTaxrate is DBNull))
                {
                    taxrate.iValue = System.Convert.ToDecimal(objTaxrate).ToString();
                }
                objTaxrate = null;
                dbtxrate.Dispose();
                 

                //信用額度和已下單金額
                scredit.iValue = "0";
                // The hidden values start at zero; scredit is set to 0 again below if the header
                // load leaves it empty.
                closed.iValue = "0";

                // npg=newload skips loading an existing header and keeps the defaults and the
                // provisional hid.
                if (Request.QueryString["npg"] != "newload")
                {
                    // This runs before the lookups below, which read custid, userid, ordid and
                    // addrid to fetch display text.
                    btn.QueryAction();

                    BaseDataProvider dp = DbSelector.GetDbClass();

                    //客戶
                    string str = "select coalesce((select shortname from cust where custid='" + SqlEscape(custid.iValue) + "'),'')";
                    // coalesce turns a missing match into '', so ToString never receives a null.
                    custid.Text = dp.ExecuteScalar(str).ToString();

                    //業務
                    str = "select coalesce((select uname from apuser where userid='" + SqlEscape(userid.iValue) + "'),'')";
                    userid.Text = dp.ExecuteScalar(str).ToString();

                    //訂單
                    str = "select coalesce((select hid||'('||ddate||')' as hname from pororderh where hid='" + SqlEscape(ordid.iValue) + "'),'')";
                    // The order shows as its hid followed by its ddate in brackets, e.g.
                    // X1(ddate).
                    ordid.Text = dp.ExecuteScalar(str).ToString();

                    //地址
                    str = "select coalesce((select addr from custaddr where addrid='" + SqlEscape(addrid.iValue) + "' and custid='" + SqlEscape(custid.iValue) + "'),'')";
                    // The address is matched on both addrid and custid.
                    addrid.Text = dp.ExecuteScalar(str).ToString();

                    // This keeps scredit as the text 0 rather than empty after the header load.
                    if (scredit.iValue == "")
                    {
                        scredit.iValue = "0";
                    }

                }


                // BindGrid runs for both new and existing loads, so the grid always has at least
                // one row.
                BindGrid();


            }
        }

        /// <summary>
        /// Reads the detail lines from porexportb with names joined from products, spec, mrpmach,
        /// apcodeb (COL and UNI) and minstock. It filters by the compid and hid in the query
        /// string, not the form fields, then binds Grid1 and links it to its update panel.
        /// </summary>
        private void BindGrid()
        {
            //Edit form grid sql statement
            SqlStr = " select porexportb.*  ,products.productname as  products_productname,spec.specname as  spec_specname,mrpmach.machname as  mrpmach_machname,u1.othername as  u1_othername,apcodeb.othername as  apcodeb_othername,minstock.stkname as  minstock_stkname";
            SqlStr += " from porexportb";
            SqlStr += " left join products on products.productid = porexportb.productid ";
            SqlStr += "  Left Join spec on spec.specid=porexportb.spec ";
            SqlStr += "  Left Join mrpmach on mrpmach.machid=porexportb.machid and mrpmach.compid=porexportb.compid ";
            SqlStr += "  Left Join apcodeb u1 on u1.code=porexportb.codecol and u1.otherid = 'COL' ";
            SqlStr += "  Left Join apcodeb on apcodeb.code=porexportb.codeuni  and apcodeb.otherid = 'UNI' ";
            SqlStr += "  Left Join minstock on minstock.stkid=porexportb.stkid";
            // A missing query-string key gives null, which SqlEscape passes through and
            // concatenation turns into '', e.g. compid=''.
            SqlStr += " where porexportb.compid='" + SqlEscape(Request.QueryString["compid"]) +
                        "' and porexportb.hid='" + SqlEscape(Request.QueryString["hid"]) + "'";

            // Get a DB query object
            BaseDataProvider dp = DbSelector.GetDbClass();


            // Create a DataView.
            DataView DV = dp.GetDataView(SqlStr);
            if (DV.Count > 0)
            {
                Grid1.DataSource = DV;
                Grid1.DataBind();
            }
            else
            {
                // With no rows the grid still gets one blank row, marked as an add row and hidden,
                // so the grid has a row to render while nothing shows.
                DataTable DT = DV.ToTable();
                DT.Rows.Add(DT.NewRow());

                Grid1.DataSource = DT;
                Grid1.DataBind();
                Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";

                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
                Grid1.Rows[0].Attributes["style"] = "display:none";


                DT.Dispose();                
            }

            // Assign the iUpdatePanel
            Grid1.iUpdatePanel = iEditGridView_UpdatePanel1;

            // Execute RegisterScript Method to process the invisible rows(Workaround of ASP.net 2 limitation)
            Grid1.RegisterScript();

            // Disconnect to DB
            dp.Disconnect();
            dp.Dispose();
            DV.Dispose();

        }

        /// <summary>
        /// Every button ends in btn.BtnClick; only a Save in Add mode changes hid first.
        /// </summary>
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // 新增存檔時取號並回填(同 por0205f), 下一張單據才拿到下一個號碼
            if (btn.PgMode == PageMode.Add && btn.ButtonID == iButtonID.Save)
            {
                iAutoID AutoID = new iAutoID();
                AutoID.Hid = "PE";
                AutoID.Pgid = btn.ProgramID;
                AutoID.inDate = ddate.iValue;
                // This overwrites the provisional hid from Page_Load and uses ddate as it stands
                // at save time.
                hid.iValue = iAutoID.GetAutoID(AutoID).AutoID;
                iAutoID.UpddateHid(AutoID);
            }
            btn.BtnClick();
        }

        /// <summary>
        /// Rebinds the detail grid from the query-string keys.
        /// </summary>
        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            BindGrid();
        }
        /// <summary>
        /// Imports order lines only when a header with this hid and compid already exists and an
        /// order is chosen; otherwise it shows a message and changes nothing.
        /// </summary>
        protected void import_Click(object sender, EventArgs e)
        {
            string SqlStr;
            BaseDataProvider dbindex = DbSelector.GetDbClass();
            // ::int casts the count to int so that the (int) unbox below matches the returned
            // type.
            SqlStr = "select count( * )::int from porexporth where hid='" + SqlEscape(hid.iValue) + "' and compid='" + SqlEscape(compid.iValue) + "'";

            // A count of 0 means the header has not been saved yet.
            if ((int)dbindex.ExecuteScalar(SqlStr) > 0)
            {
                if (ordid.iValue != "")
                {
                    // sp_por0203 takes the company, the order and the hid in that order.
                    SqlStr = "select sp_por0203('" + SqlEscape(compid.iValue) + "','" + SqlEscape(ordid.iValue) + "','" + SqlEscape(hid.iValue) + "')";
                    dbindex.ExecuteSQL(SqlStr);

                    // Redirects to por0203f.aspx with compid and hid in the query string, the keys
                    // that BindGrid reads.
                    string url = "../POR/por0203f.aspx?compid=" + compid.iValue + "&hid=" + hid.iValue;
                    Response.Redirect(url);
                }
                else
                {
                    btn.MsgBox("請選擇訂單單號");
                }
            }
            else
            {
                btn.MsgBox("請先保存頭檔");
            }
            dbindex.Disconnect();
        }
        protected void custid_OnSelectedChange(object sender, EventArgs e)
        {
            BaseDataProvider dp = DbSelector.GetDbClass();

            // Both pickers get the raw customer ID appended as &custid=.
            addrid.Parameters = "&custid=" + custid.iValue;
            ordid.Parameters = "&custid=" + custid.iValue;
            string SqlStr = " select empid from cust where custid='" + SqlEscape(custid.iValue) + "'";
            // Convert.ToString turns a null or DBNull result into an empty string, which clears
            // userid when the customer has no empid.
            userid.iValue = Convert.ToString(dp.ExecuteScalar(SqlStr));

        }

    }

}
