/*
 * Drives a master-detail form: the header gets its default values from a series of single-value
 * database lookups, and the detail grid lists porexportb rows joined to product and code names.
 * Page_Load sets up the editable grid and the toolbar on every request. Only on the first request
 * does it stamp the company, today's date and a generated document number, load the header
 * defaults, and then either leave them (npg=newload) or run the toolbar's query action, and in
 * both cases it binds the grid. BindGrid serves both the first load and the query button. The
 * toolbar handler takes a fresh number when a new document is saved.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.UI.Utility;
using System.Web.UI.WebControls;



namespace SOR
{
    public partial class SOR0203f : System.Web.UI.Page
    {
        /// <summary>
        /// Holds the detail query that BindGrid builds; Page_Load declares its own local SqlStr,
        /// which shadows this field for the header lookups.
        /// </summary>
        private string SqlStr;

        protected void Page_Load(object sender, EventArgs e)
        {
            #region For iEditGridView
            // These grid and toolbar settings run on every request, postbacks included, while the
            // data loading further down runs only on the first request.
            iEditGridView_HiddenPanel.Attributes["style"] = "display:none";
            iEditGridView_ParentRequest.Attributes["style"] = "display:none";
            #endregion

            #region For iEditGridView
            Grid1.Columns[0].HeaderText = iMessage.GetString(iString.btn_Del);
            Grid1.Attributes["bordercolor"] = "#666666";
            // Add and delete are turned on with localized captions, and their clicks go to the
            // client functions iEditGridView_AddNewRow and iEditGridView_DeleteRow set just below.
            Grid1.ButtonItemLayOut.AllowAddNew = true;
            Grid1.ButtonItemLayOut.AddButtonText = iMessage.GetString(iString.btn_New);
            Grid1.ButtonItemLayOut.AllowDelete = true;
            Grid1.ButtonItemLayOut.DelButtonText = iMessage.GetString(iString.btn_Del);

            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()";
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()";
            #endregion


            #region For sMasterForm
            // The toolbar is tied to Panel1 on every request, before any of its actions such as
            // QueryAction or BtnClick run.
            btn.DataContainer = this.Panel1;
            #endregion



            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "SOR0203f";


                compid.iValue = Belneren.Web.Business.Business.Compid;
                ddate.iValue = Belneren.Web.Utility.iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);

                // A document number is requested with prefix PE, this page's program id and
                // today's date, and it is only displayed here; btn_ToolBarClick requests it again
                // and records it when a new document is saved.
                Belneren.Web.Business.iAutoID kid = new Belneren.Web.Business.iAutoID();
                kid.Hid = "PE";
                kid.Pgid = btn.ProgramID;
                kid.inDate = ddate.iValue;
                hid.iValue = Belneren.Web.Business.iAutoID.GetAutoID(kid).AutoID;

                ordid.DataSchema = "SOR0203f";
                ordid.FieldID = "ordid";

                object objValue;
                Belneren.Web.DataAccess.BaseDataProvider BDC;

                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                string SqlStr;
                // Each header default below follows the same steps: a new provider, one
                // ExecuteScalar, an assignment unless the result is DBNull, then Dispose. A DBNull
                // result leaves the control unchanged, while any other result, a null reference
                // included, is cast to string and assigned. The company filter comes from
                // UserProfile's compid item, not Business.Compid.
                SqlStr = "select custid from pororderh where hid='' and compid='" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    custid.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select custname from pororderh where hid='' and compid='" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    custname.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select case when ''<>'' then '('||''||')'||'' else  '' end";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    custdisp.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select addr from pororderh where hid='' and compid='" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    addrid.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                // The code is wrapped in parentheses ahead of the name, so code 01 with name X
                // gives (01)X.
                SqlStr = "select '('||codeship||')'||shipname from pororderh where hid='' and compid='" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    shipname.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select '('||codepz||')'||pzname from pororderh where hid=''";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    pzname.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select contack from pororderh where hid='' and compid='" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    contack.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select cmotel from pororderh where hid='' and compid='" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    cmotel.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select zipcode from pororderh where hid='' and compid='" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    zipcode.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();



               // The tax-code list is filled from apcodeb entries with otherid tx before the
               // stored codetx is assigned, so the assignment is made against a list that is
               // already bound.
               SqlStr = "select othername,code from apcodeb where otherid='tx'";
                codetx.DataBind(SqlStr, false, Belneren.Web.iItemType.ItemIsString, "");
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select codetx from pororderh where compid = '" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "' and hid = ''";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    codetx.iValue = (string)objValue;
                }
                objValue = null;
                BDC.Dispose();
                BDC = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SqlStr = "select taxrad from comp where compid = '" + Belneren.Web.Business.UserProfile.get_Items("compid").ToString() + "'";
                objValue = BDC.ExecuteScalar(SqlStr);
                if (!(objValue is System.DBNull))
                {
                    // taxrad goes through decimal and back to text in the current culture's number
                    // format, so a stored 0.17 shows as 0.17; a value that is not numeric would
                    // make ToDecimal throw.
                    taxrate.iValue = System.Convert.ToString(System.Convert.ToDecimal(objValue));
                }
                objValue = null;
                BDC.Dispose();


                amt.iValue = "0";

                credit.iValue = "0";
                scredit.iValue = "0";
                closed.iValue = "0";

                // Only npg=newload skips the load. Any other value, or no npg at all, runs the
                // toolbar's query action, which may overwrite the defaults above. The grid is
                // bound either way.
                if (Request.QueryString["npg"] == "newload")
                {
                }
                else
                {
                    btn.QueryAction();
                }
                BindGrid();

            }
            
        }

        /// <summary>
        /// Reads compid and hid from the query string, not from the form fields. Left joins add the
        /// product name and the spec and col code names without dropping rows that have no match.
        /// Single quotes are doubled before the values are embedded, so hid A'1 becomes A''1, and a
        /// missing parameter becomes an empty string.
        /// </summary>
        private void BindGrid()
        {
            #region SQL
            SqlStr = " select porexportb.*  ,syj_products.productname as  syj_products_productname,s.othername as  s_othername,col.othername as  col_othername";
            SqlStr += " from porexportb";
            SqlStr += " left join syj_products on syj_products.productid = porexportb.productid  Left Join apcodeb s on s.code=porexportb.spec and s.otherid='spec'  Left Join apcodeb col on col.code=porexportb.codecol and col.otherid='col'";
            SqlStr = SqlStr + " where porexportb.compid='" + (Request.QueryString["compid"] ?? "").Replace("'", "''") + "' and porexportb.hid='" + (Request.QueryString["hid"] ?? "").Replace("'", "''") + "'";
            #endregion

            BaseDataProvider BDC = DbSelector.GetDbClass();
            DataView dv = BDC.GetDataView(SqlStr);
            if (dv.Count > 0)
            {
                Grid1.DataSource = dv;
                Grid1.DataBind();
            }
            else
            {
                // With no rows, one blank row is added and bound. Its grid row is then tagged
                // RowState.Add, tinted and hidden, so the grid always has a row at index 0, which
                // the next lines depend on.
                DataTable dt = dv.ToTable();
                dt.Rows.Add(dt.NewRow());
                Grid1.DataSource = dt;
                Grid1.DataBind();
                Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";
                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
                Grid1.Rows[0].Attributes["style"] = "display:none";
                dt.Dispose();
            }

            // The update panel and script are registered after binding, and the provider is
            // disconnected before it is disposed.
            Grid1.iUpdatePanel = this.iEditGridView_UpdatePanel1;
            Grid1.RegisterScript();
            BDC.Disconnect();
            BDC.Dispose();
            dv.Dispose();
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // 新增存檔時取號並回填(同 por0205f), 下一張單據才拿到下一個號碼
            if (btn.PgMode == Belneren.Web.PageMode.Add && btn.ButtonID == Belneren.Web.iButtonID.Save)
            {
                // The number is requested again at save time and replaces the one shown since page
                // load, and UpddateHid is then called with the same request. Both run before
                // BtnClick, so the toolbar action sees the new value in hid.
                Belneren.Web.Business.iAutoID kid = new Belneren.Web.Business.iAutoID();
                kid.Hid = "PE";
                kid.Pgid = btn.ProgramID;
                kid.inDate = ddate.iValue;
                hid.iValue = Belneren.Web.Business.iAutoID.GetAutoID(kid).AutoID;
                Belneren.Web.Business.iAutoID.UpddateHid(kid);
            }
            btn.BtnClick();
        }

        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            // Rebinds from the query string, so the grid follows the compid and hid in the URL
            // rather than any edited header field.
            BindGrid();
        }

        protected void btnDelAs_Click(object sender, EventArgs e)
        {

            // 标为删除的行按键值(带参数)删除
            Belneren.Web.DataAccess.BaseDataProcess dbProc = Belneren.Web.DataAccess.DbSelector.GetDbProcess();
            foreach (DataRow row in asGridView.GetDataTable().Rows)
            {
                // Only rows in Deleted state are handled. Their values must be read through
                // DataRowVersion.Original, because a deleted row's current values cannot be
                // accessed. The key is the session company plus the row's original productid and
                // matid.
                if (row.RowState != DataRowState.Deleted) continue;
                System.Collections.Specialized.NameValueCollection where = new System.Collections.Specialized.NameValueCollection();
                where["compid"] = Belneren.Web.Business.Business.Compid; where["productid"] = row["productid", DataRowVersion.Original].ToString(); where["matid"] = row["matid", DataRowVersion.Original].ToString();
                dbProc.NV_Delete(where, "syj_productas");
            }
        }
        protected void btnAsQuery_Click(object sender, EventArgs e)
        {

        }

    }
}
