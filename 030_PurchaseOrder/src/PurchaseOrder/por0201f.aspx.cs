/*
 * Edits one purchase order: its header lives in Panel1 and its detail lines in Grid1, and the
 * toolbar btn queries and saves under schema por0201f. The first request fills in defaults, a
 * provisional PR number, the code lists and customer-derived fields. Unless npg is newload, it
 * then loads the record with btn.QueryAction and replaces dropdown display text with looked-up
 * names. BindGrid loads detail rows by the compid and hid in the query string, and QueryBtn reruns
 * it. An add-mode save draws a fresh number before btn.BtnClick runs, and picking a customer
 * repoints the address list and the salesperson.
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
    public class por0201f : System.Web.UI.Page
    {
        /// <summary>
        /// Holds the detail query that BindGrid rebuilds on every call; Page_Load declares a local
        /// of the same name that hides this field.
        /// </summary>
        private string SqlStr;

        protected sMasterFormToolBar btn;
        protected ScriptManager ScriptManager1;
        protected iPanel Panel1;
        protected iHtmlInputHidden compid;
        protected iHtmlInputHidden orderman;
        protected iHtmlInputHidden taxrate;
        protected iHtmlInputHidden tel;
        protected iHtmlInputHidden begdate;
        protected iHtmlInputHidden enddate;
        protected iHtmlInputHidden coderem;
        protected iSelectDate ddate;
        protected iTextBox hid;
        protected iDropDownInput custid;
        protected iTextBox caseno;
        protected UpdatePanel up1;
        protected iDropDownInput userid;
        protected iCheckBox ispreorder;
        protected UpdatePanel up2;
        protected iDropDownInput addr;
        protected iDropDownList codetx;
        protected iTextBoxNumeric amt;
        protected iTextBoxNumeric prepay;
        protected iDropDownList codepz;
        protected iDropDownList codetpa;
        protected iTextBoxNumeric checkdate;
        protected iTextBox contack;
        protected iTextBox cmotel;
        protected iCheckBox closed;
        protected iSelectDate closedate;
        protected iTextBox memo;
        protected iHtmlInputHidden total;
        protected iPanel iEditGridView_HiddenPanel;
        protected iTextBox compid_GridViewEdit;
        protected iTextBox ddate_GridViewEdit;
        protected iTextBox hid_GridViewEdit;
        protected iTextBoxNumeric bodyno_GridViewEdit;
        protected iDropDownInput productid_GridViewEdit;
        protected iTextBox spec_GridViewEdit;
        protected iDropDownInput machid_GridViewEdit;
        protected iDropDownInput codecol_GridViewEdit;
        protected iDropDownInput codeuni_GridViewEdit;
        protected iTextBoxNumeric num_GridViewEdit;
        protected iTextBoxNumeric uniprice_GridViewEdit;
        protected iTextBoxNumeric amt_GridViewEdit;
        protected iTextBoxNumeric bkqty_GridViewEdit;
        protected iTextBox flag_GridViewEdit;
        protected iSelectDate pdate_GridViewEdit;
        protected iCheckBox iszg_GridViewEdit;
        protected iCheckBox isjf_GridViewEdit;
        protected iDropDownList coderem_GridViewEdit;
        protected iTextBox shid_GridViewEdit;
        protected iTextBox sbodyno_GridViewEdit;
        protected iPanel iEditGridView_ParentRequest;
        protected iTextBox compid_ParentKey;
        protected iTextBox ddate_ParentKey;
        protected iTextBox hid_ParentKey;
        protected UpdatePanel iEditGridView_UpdatePanel1;
        protected iEditGridView Grid1;
        protected Button QueryBtn;

        /// <summary>
        /// Doubles every single quote so the value can sit between quotes in the concatenated SQL,
        /// for example O'Neil becomes O''Neil; a null passes through and then concatenates as
        /// nothing.
        /// </summary>
        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // These settings run on every request, postbacks included, and Page_Load comes before
            // the control event handlers, so the grid's labels, add and delete buttons and client
            // script handlers are in place before any handler uses the grid.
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

            // Points the toolbar at Panel1 on every request, before btn_ToolBarClick can call
            // btn.BtnClick.
            btn.DataContainer = Panel1;

            if (!IsPostBack)
            {
                btn.DataSchema = "por0201f";
                ddate.iValue = iDateFunctions.Today();
                compid.iValue = Business.Compid;

                // The PR number built from this program's id and the order date is only displayed
                // here; the counter update through UpddateHid happens in btn_ToolBarClick on an
                // add-mode save, which fetches the number again.
                iAutoID autohid = new iAutoID();
                autohid.Hid = "PR";
                autohid.Pgid = btn.ProgramID;
                autohid.inDate = ddate.iValue;
                hid.iValue = iAutoID.GetAutoID(autohid).AutoID;

                custid.DataSchema = "por0201f";
                custid.FieldID = "custid";
                userid.DataSchema = "por0201f";
                userid.FieldID = "userid";

                // Each lookup in this block opens its own provider and assigns the control only
                // when ExecuteScalar returns non-null, so a missing value leaves the control
                // unchanged.
                BaseDataProvider dt1;
                dt1 = DbSelector.GetDbClass();
                string SqlStr1;
                SqlStr1 = "select empid from cust where compid = '" + SqlEscape(compid.iValue) + "' and custid = ''";
                object ss1 = dt1.ExecuteScalar(SqlStr1);
                if (ss1 != null)
                {
                    userid.iValue = (string)ss1;
                }
                ss1 = null;
                dt1.Dispose();

                ispreorder.iValue = "0";

                addr.DataSchema = "por0201f";
                addr.FieldID = "addr";

                string SqlStrtd = "select othername,code from apcodeb where otherid='tx'";
                codetx.DataBind(SqlStrtd, true, iItemType.ItemIsString, "0");
                codetx.iValue = "1";

                string SqlStrpz = "select othername,code from apcodeb where otherid='pz'";
                codepz.DataBind(SqlStrpz, true, iItemType.ItemIsString, "0");

                string SqlStrtpa = "select othername,code from apcodeb where otherid='tpa'";
                codetpa.DataBind(SqlStrtpa, true, iItemType.ItemIsString, "0");

                BaseDataProvider dt;
                dt = DbSelector.GetDbClass();
                string SqlStr;
                SqlStr = "select contack from cust where compid = '" + SqlEscape(compid.iValue) + "' and custid = ''";
                object ss = dt.ExecuteScalar(SqlStr);
                if (ss != null)
                {
                    contack.iValue = (string)ss;
                }
                ss = null;
                dt.Dispose();

                BaseDataProvider dt0;
                dt0 = DbSelector.GetDbClass();
                string SqlStr0;
                SqlStr0 = "select cmotel from cust where compid = '" + SqlEscape(compid.iValue) + "' and custid = ''";
                object ss0 = dt0.ExecuteScalar(SqlStr0);
                if (ss0 != null)
                {
                    cmotel.iValue = (string)ss0;
                }
                ss0 = null;
                dt0.Dispose();
                // The grid's editor dropdowns read their choices through schema por0201bg,
                // separate from the header's por0201f.
                productid_GridViewEdit.DataSchema ="por0201bg";                
                productid_GridViewEdit.FieldID = "productid";
                machid_GridViewEdit.DataSchema = "por0201bg";                
                machid_GridViewEdit.FieldID = "machid";
                codecol_GridViewEdit.DataSchema = "por0201bg";                
                codecol_GridViewEdit.FieldID = "codecol";
                codeuni_GridViewEdit.DataSchema = "por0201bg";                
                codeuni_GridViewEdit.FieldID = "codeuni";

                BaseDataProvider dt2;
                dt2 = DbSelector.GetDbClass();
                string SqlStr2;
                // coalesce turns a null price into 0, and ToString puts that number into the unit
                // price editor.
                SqlStr2 = "select coalesce(uniprice,0) from mrpmacb where machid='' and codecol=''";
                object ss2 = dt2.ExecuteScalar(SqlStr2);
                if (ss2 != null)
                {
                    uniprice_GridViewEdit.iValue = ss2.ToString();
                }
                ss2 = null;
                dt2.Dispose();

                // Starting values for the hidden row editors: flag is 0 and isjf is 1.
                flag_GridViewEdit.iValue = "0";
                isjf_GridViewEdit.iValue = "1";

                string SqlStrxm = "select rem.othername,rem.code from apcodeb rem where rem.otherid='rem'";
                coderem_GridViewEdit.DataBind(SqlStrxm, false, iItemType.ItemIsString, "0");

                // Any request without npg=newload is treated as opening an existing order.
                if (Request.QueryString["npg"] != "newload")
                {
                    // QueryAction runs before the lookups below, so they read custid, userid and
                    // addr as QueryAction leaves them.
                    btn.QueryAction();

                    BaseDataProvider dt1cust;
                    dt1cust = DbSelector.GetDbClass();
                    // The outer coalesce makes the statement return an empty string when no
                    // customer matches, so ToString always has a value to work on.
                    string SqlStr1cust = "select coalesce(( select coalesce(shortname,'') from cust where custid='" + SqlEscape(custid.iValue) + "'),'')";
                    custid.Text = (dt1cust.ExecuteScalar(SqlStr1cust)).ToString();
                    string SqlStr1user = "select coalesce((select coalesce(uname,'') from apuser where userid='" + SqlEscape(userid.iValue) + "'),'')";
                    userid.Text = (dt1cust.ExecuteScalar(SqlStr1user)).ToString();
                    // The address name is matched on addrid and custid together, and the lookup is
                    // skipped when addr is empty.
                    if ( addr.iValue != "")
                    {
                        string SqlStr1addr = "select coalesce((select coalesce(addr,'') from custaddr where addrid='" + SqlEscape(addr.iValue) + "' and custid='" + SqlEscape(custid.iValue) + "'),'')";
                        addr.Text = (dt1cust.ExecuteScalar(SqlStr1addr)).ToString();
                    }
                    dt1cust.Disconnect();

                }

                // BindGrid runs on the first request in both modes, so a new order still gets a
                // bound grid.
                BindGrid();
            }
        }
        /// <summary>
        /// Selects the order's detail rows from pororderb and joins in the names for products,
        /// machines and the COL, UNI and rem codes. The rows are keyed by the compid and hid in the
        /// query string, not by the header controls.
        /// </summary>
        private void BindGrid()
        {
            SqlStr = " select pororderb.*  ,products.productname as  products_productname,mrpmach.machname as  mrpmach_machname,u1.othername as  u1_othername,apcodeb.othername as  apcodeb_othername,rem.othername as  rem_othername";
            SqlStr = SqlStr + " from pororderb";
            SqlStr = SqlStr + "  Left Join products on products.productid=pororderb.productid  Left Join mrpmach on mrpmach.machid=pororderb.machid and mrpmach.compid=pororderb.compid  Left Join apcodeb u1 on u1.code=pororderb.codecol and u1.otherid = 'COL'  Left Join apcodeb on apcodeb.code=pororderb.codeuni and apcodeb.otherid = 'UNI'  Left Join apcodeb rem on rem.code=pororderb.coderem and rem.otherid='rem'";
            SqlStr += " where pororderb.compid='" + SqlEscape(Request.QueryString["compid"]) + "' and pororderb.hid='" + SqlEscape(Request.QueryString["hid"]) + "'";

            BaseDataProvider provider = DbSelector.GetDbClass();
            DataView dv = provider.GetDataView(SqlStr);
            if (dv.Count > 0)
            {
                Grid1.DataSource = dv;
                Grid1.DataBind();
            }
            else
            {
                // With no rows, dv.ToTable keeps the column layout. One blank row is added and
                // bound, then flagged RowState.Add, tinted and hidden, so Grid1.Rows[0] exists
                // even for an empty order.
                DataTable cloneTable = dv.ToTable();
                cloneTable.Rows.Add(cloneTable.NewRow());
                Grid1.DataSource = cloneTable;
                Grid1.DataBind();
                Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";
                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
                Grid1.Rows[0].Attributes["style"] = "display:none";
                cloneTable.Dispose();
            }
            // Both branches reach this point, so the update panel and script registration are set
            // whether real rows or the hidden blank row were bound.
            Grid1.iUpdatePanel = iEditGridView_UpdatePanel1;
            Grid1.RegisterScript();
            provider.Disconnect();
            provider.Dispose();
            dv.Dispose();
        }
        /// <summary>
        /// Only the add-mode Save case reaches the numbering block, and every other button goes
        /// straight to btn.BtnClick. hid is set before BtnClick, so the save carries the number
        /// drawn now rather than the one shown at load.
        /// </summary>
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // 新增存檔時取號並回填(同 por0205f), 下一張單據才拿到下一個號碼
            if (btn.PgMode == PageMode.Add && btn.ButtonID == iButtonID.Save)
            {
                iAutoID autohid = new iAutoID();
                autohid.Hid = "PR";
                autohid.Pgid = btn.ProgramID;
                autohid.inDate = ddate.iValue;
                hid.iValue = iAutoID.GetAutoID(autohid).AutoID;
                iAutoID.UpddateHid(autohid);
            }
            btn.BtnClick();
        }

        /// <summary>
        /// Reloads only the detail grid, using the same query-string keys; the header controls are
        /// left as they are.
        /// </summary>
        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            BindGrid();
        }

        /// <summary>
        /// On a customer change, the address list gets custid as an extra parameter and userid
        /// becomes that customer's empid. Convert.ToString yields an empty string when the scalar
        /// is null or DBNull.
        /// </summary>
        protected void custid_OnSelectedChange(object sender, EventArgs e)
        {
            BaseDataProvider provider = DbSelector.GetDbClass();
            addr.DataSchema = "por0201f";
            addr.FieldID = "addr";
            addr.Parameters = "&custid=" + custid.iValue;
            string SqlStr = " select empid from cust where custid='" + SqlEscape(custid.iValue) + "'";
            userid.iValue = Convert.ToString(provider.ExecuteScalar(SqlStr));
        }
    }
}
