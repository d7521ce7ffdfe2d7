namespace INC
{
    using Belneren.Web;
    using Belneren.Web.UI.WebControls;
    using Belneren.Web.Business;
    using Belneren.Web.Utility; 
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Web;
    using System.Web.SessionState;
    using System.Web.UI;
    using System.Web.UI.WebControls;
    using System.Web.UI.HtmlControls;
    using Belneren.Web.DataAccess; 
    using Npgsql;

	/// <summary>
	/// ASP.NET binds the protected fields to the markup controls with the same IDs, so renaming a
	/// field or a control breaks that link.
	/// </summary>
	public class INC010201f : System.Web.UI.Page
    {
        protected HtmlForm inc010201f;
        protected iMasterFormToolBar btn;
        protected iPanel Panel1;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_hid;
        protected iTextBox hid;
        protected iTextBox compid;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_ddate;
        protected iSelectDate ddate;
        protected iTextBox yymm;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_ddate1;
        protected iSelectDate ddate1;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_ddate2;
        protected iSelectDate ddate2;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_custid;
        protected iDropDownInput custid;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_empid;
        protected iDropDownInput empid;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_ordid;
        protected iDropDownInput ordid;
        protected iDataGrid grid2;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_periodtot;
        protected iTextBoxNumeric periodtot;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_seltotal;
        protected iTextBoxNumeric seltotal;
        protected System.Web.UI.WebControls.Button Addbtn;
        protected System.Web.UI.WebControls.Button delBtn;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_total;
        protected iTextBoxNumeric total;
        protected System.Web.UI.WebControls.Label FD1_inc010201f_subtotal;
        protected iTextBoxNumeric subtotal;
        protected System.Web.UI.WebControls.Button autobtn;
        protected System.Web.UI.WebControls.DataGrid Grid1;
        /// <summary>
        /// nextcheck, precheck and checkcode are filled by getnextcheck; a checkcode of "1" makes
        /// btn_ToolBarClick refuse ConfirmDel.
        /// </summary>
        protected iTextBox nextcheck;
        protected iTextBox precheck;
        protected iTextBox checkcode;
        protected iTextBox allsethid;
        /// <summary>
        /// The page object is created anew for each request, so each request gets its own SqlIncDb
        /// instance.
        /// </summary>
        private SqlIncDb incdb = new SqlIncDb();

        /// <summary>
        /// compid is refreshed from the user profile on every request, postbacks included, before
        /// any event handler reads it; the setup in the IsPostBack branch runs only on the first
        /// GET.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {
            compid.Text = UserProfile.get_Items("compid").ToString();
            if (!Page.IsPostBack)
            {
                btn.DataContainer = Panel1;
                btn.DataSchema = "inc010201f";
                AccessRight.SetUserRight(btn);
                apinit();
                this.allsethid.iValue = this.incdb.GetAllsethid(UserProfile.get_Items("compid").ToString(), "re");
                this.Grid1.Enabled = false;
                // A missing npg parameter is null, which is not "newload", so a plain request
                // takes the query path and shows the document whose hid the toolbar query
                // supplies; fdel_incorech comes back here with npg=newload to start a blank
                // document.
                if (Request.QueryString["npg"] != "newload")
                {
                    btn.QueryAction();
                    fquery();
                }
                else
                {
                    beforeadd();
                }
            }
        }

        /// <summary>
        /// Doubles every single quote so that a value can sit inside a quoted SQL literal, for
        /// example O'Neil becomes O''Neil; null is returned as null.
        /// </summary>
        private static string sqlQuote(string value)
        {
            return value == null ? value : value.Replace("'", "''");
        }

        #region inoder-001-1
        /// <summary>
        /// The total boxes get a readonly HTML attribute so that the user can't type in them while
        /// client script can still write them. Labels and column headers come from
        /// iMessage.GetTitle, with the second argument as the default text. Headers are set by
        /// column index, so the column order in the markup must match; grid2 column 0 is left
        /// untouched.
        /// </summary>
        private void apinit()
        {
            periodtot.Attributes.Add("readonly", "true");
            seltotal.Attributes.Add("readonly", "true");
            total.Attributes.Add("readonly", "true");
            subtotal.Attributes.Add("readonly", "true");

            FD1_inc010201f_hid.Text = iMessage.GetTitle("FD1_inc010201f_hid", "單號");
            FD1_inc010201f_ddate.Text = iMessage.GetTitle("FD1_inc010201f_ddate", "日期");
            FD1_inc010201f_ddate1.Text = iMessage.GetTitle("FD1_inc010201f_ddate1", "结帐日起");
            FD1_inc010201f_ddate2.Text = iMessage.GetTitle("FD1_inc010201f_ddate2", "结帐日迄");
            FD1_inc010201f_custid.Text = iMessage.GetTitle("FD1_inc010201f_custid", "客戶代码");
            FD1_inc010201f_empid.Text = iMessage.GetTitle("FD1_inc010201f_empid", "收款人");
            FD1_inc010201f_ordid.Text = iMessage.GetTitle("FD1_inc010201f_ordid", "訂單");
            FD1_inc010201f_periodtot.Text = iMessage.GetTitle("FD1_inc010201f_periodtot", "本期應收");
            FD1_inc010201f_seltotal.Text = iMessage.GetTitle("FD1_inc010201f_seltotal", "沖帳金額");
            FD1_inc010201f_total.Text = iMessage.GetTitle("FD1_inc010201f_total", "可沖帳額");
            FD1_inc010201f_subtotal.Text = iMessage.GetTitle("FD1_inc010201f_subtotal", "沖帳餘額");
            Addbtn.Text = iMessage.GetTitle("BTN_inc010201f_addbtn", "新增收款");
            delBtn.Text = iMessage.GetTitle("BTN_inc010201f_delbtn", "刪除收款");
            autobtn.Text = iMessage.GetTitle("BTN_inc010201f_autobtn", "沖帳明細");
            grid2.Columns[1].HeaderText = iMessage.GetTitle("FD1_inc010201f_skb", "收款別");
            grid2.Columns[2].HeaderText = iMessage.GetTitle("FD1_inc010201f_samt", "金額");
            grid2.Columns[3].HeaderText = iMessage.GetTitle("FD1_inc010201f_pjhid", "單據號碼");
            grid2.Columns[4].HeaderText = iMessage.GetTitle("FD1_inc010201f_bank", "銀行");
            grid2.Columns[5].HeaderText = iMessage.GetTitle("FD1_inc010201f_mskm", "明細科目");
            grid2.Columns[6].HeaderText = iMessage.GetTitle("FD1_inc010201f_deptid", "部門");
            grid2.Columns[7].HeaderText = iMessage.GetTitle("FD1_inc010201f_memo", "備註");
            Grid1.Columns[0].HeaderText = iMessage.GetTitle("FD1_inc010201f_byddb", "異動單別");
            Grid1.Columns[1].HeaderText = iMessage.GetTitle("FD1_inc010201f_bddate", "結帳日期");
            Grid1.Columns[2].HeaderText = iMessage.GetTitle("FD1_inc010201f_bhid", "單號");
            Grid1.Columns[3].HeaderText = iMessage.GetTitle("FD1_inc010201f_bbodyno", "序號");
            Grid1.Columns[4].HeaderText = iMessage.GetTitle("FD1_inc010201f_bcredit", "應收帳款");
            Grid1.Columns[5].HeaderText = iMessage.GetTitle("FD1_inc010201f_bncredit", "未收金額");
            Grid1.Columns[6].HeaderText = iMessage.GetTitle("FD1_inc010201f_bscredit", "沖帳金額"); 
        }
       
        /// <summary>
        /// The number is only previewed: GetAutoID is called without UpddateHid, so the counter
        /// does not advance here, and fsave fetches and reserves the number again at save time.
        /// Slashes are removed from the date to give the compact form that the generator takes as
        /// inDate.
        /// </summary>
        private void beforeadd()
        {
            ddate.iValue = iDateFunctions.Today();
            iAutoID aids = new iAutoID();
            aids.CompID = UserProfile.get_Items("compid").ToString();
            aids.inDate = ddate.iValue.Replace("/", "");
            aids.Hid = "OC";
            this.hid.Text = iAutoID.GetAutoID(aids).AutoID;
            setfocus("ddate1");
            getnextcheck();
        }

        /// <summary>
        /// Reads the first setidb row for hid 'OC' and the company. If a row is found, nextcheck
        /// gets its empid2 and checkcode is "0". If none is found, nextcheck becomes "none" and
        /// checkcode "1", which later blocks deletion. precheck is always the current user.
        /// </summary>
        private void getnextcheck()
        {
            string sSQL;
            sSQL = "select empid2 from setidb where  hid='OC' and compid = '" + sqlQuote(compid.iValue) + "' LIMIT 1";
            BaseDataProvider o = DbSelector.GetDbClass();
            NpgsqlDataReader dr = (NpgsqlDataReader)o.GetDataReader(sSQL);

            if (dr.Read())
            {
                this.nextcheck.iValue = Convert.ToString(dr.GetValue(0));
                this.precheck.iValue = UserProfile.get_Items("userid").ToString();
                this.checkcode.iValue = "0";
            }
            else
            {
                this.checkcode.iValue = "1";
                this.nextcheck.iValue = "none";
                this.precheck.iValue = UserProfile.get_Items("userid").ToString();
            }
            // The reader is closed before the provider is disposed.
            dr.Close();
            o.Dispose();
        }


        /// <summary>
        /// Deletes by hid and compid, clears Grid1, then transfers to this page with npg=newload so
        /// that Page_Load prepares a blank document. Server.Transfer ends the current request, so
        /// nothing after it runs.
        /// </summary>
        protected void fdel_incorech()
        {

            incdb.Delincorech(this.hid.Text, this.compid.Text);
            this.Grid1.DataSource = null;
            this.Grid1.DataBind();
            Server.Transfer("inc010201f.aspx?npg=newload");

        }

        /// <summary>
        /// Each drop-down keeps its code in iValue and shows a looked-up name in Text. A lookup
        /// that finds no row returns null, and the Text is then left as it was. ordid first shows
        /// its raw code, which stays in place when porexporth has no matching hid. Both grids are
        /// then bound from the stored rows, and the bank and department names are resolved row by
        /// row.
        /// </summary>
        protected void fquery()
        {
            string strSQL = "";
            BaseDataProvider baseDataProvider = DbSelector.GetDbClass();

            strSQL = "select shortname from cust where  custid = '" + sqlQuote(custid.iValue) + "'";
            object name = baseDataProvider.ExecuteScalar(strSQL);
            if (!object.Equals(name, null))
            {
                custid.Text = name.ToString();
            }

            strSQL = "select uname from apuser where userid='" + sqlQuote(empid.iValue) + "'";
            object empname = baseDataProvider.ExecuteScalar(strSQL);
            if (!object.Equals(empname, null))
            {
                this.empid.Text = empname.ToString();
            }

            this.ordid.Text = ordid.iValue;
            strSQL = "select hid from porexporth where compid = '" + sqlQuote(compid.iValue) + "' and hid = '" + sqlQuote(ordid.iValue) + "'";
            object ordname = baseDataProvider.ExecuteScalar(strSQL);
            if (!object.Equals(ordname, null))
            {
                this.ordid.Text = ordname.ToString();
            }

            Grid1.DataSource = incdb.GetincorecbDataView(this.hid.Text, this.compid.Text);
            Grid1.DataBind();

            grid2.DataSource = incdb.GetincoreccDataView(this.hid.Text, this.compid.Text, "re");
            grid2.DataBind();
            //繫結等號後顯示的TEXT
             foreach (DataGridItem dgItem in grid2.Items)
             {

                 strSQL = "select name from bank where bankid='" + sqlQuote(((iDropDownInput)dgItem.FindControl("bankid")).iValue) + "'";
                 object bank = baseDataProvider.ExecuteScalar(strSQL);
                 if (!object.Equals(bank, null))
                 {
                     ((iDropDownInput)dgItem.FindControl("bankid")).Text = Convert.ToString(bank);
                 }

                 strSQL = "select name from dept where deptid='" + sqlQuote(((iDropDownInput)dgItem.FindControl("deptid")).iValue) + "'";
                 object dept = baseDataProvider.ExecuteScalar(strSQL);
                 if (!object.Equals(dept, null))
                 {
                     ((iDropDownInput)dgItem.FindControl("deptid")).Text = Convert.ToString(dept);
                 }
             }
             // fsave stores a document only when total equals seltotal, so copying total gives the
             // offset amount that was stored.
             this.seltotal.iValue = this.total.iValue;
             fdisable();
             baseDataProvider.Dispose();

        }

        /// <summary>
        /// Locks the header inputs, both grids and the three action buttons. It runs after a load
        /// and after a successful save, so the shown document can't be edited in place.
        /// </summary>
        protected void fdisable()
        {
            this.ddate.Enabled = false;
            this.custid.ReadOnly = true;
            this.ordid.ReadOnly = true;
            this.ddate1.Enabled = false;
            this.ddate2.Enabled = false;
            this.empid.Enabled = false;
            this.periodtot.Enabled = false;
            this.total.Enabled = false;
            this.seltotal.Enabled = false;
            this.Grid1.Enabled = false;
            this.grid2.Enabled = false;
            this.autobtn.Enabled = false;
            this.Addbtn.Enabled = false;
            this.delBtn.Enabled = false;
            
        }

        /// <summary>
        /// 將沖沖帳明細GRID 清空
        /// </summary>
        private void fempty()
        {
            Grid1.Enabled = false;
            Grid1.DataSource = null;
            Grid1.DataBind();
        }

        /// <summary>
        /// Order of steps: reject unequal totals, check each cheque's remaining value, then
        /// generate and reserve the number, insert the header, and only after that the Grid1 rows
        /// and grid2 lines. Both checks return before anything is written.
        /// </summary>
        private void fsave()
        {
            string sSQL,msg;
            decimal namt = 0;
            iAutoID aid = new iAutoID();
            CheckBox Checkbox1;
            iTextBox sethid, memo1, ordid1, setname, codeiasname, codeias, icbodyno, coursebid;
            iDropDownInput bankid, deptid, temphid, codeacf;
            iTextBox memo, recchkid, createdate, incsethid;
            iTextBoxNumeric amt, scredit, credit, ncredit;


            BaseDataProvider baseDataProvider = DbSelector.GetDbClass();


            // Commas are removed from both sides so that a formatted "1,000" compares equal to
            // "1000". On a mismatch, a startup script clicks Addbtn, which posts back and appends
            // an empty grid2 row.
            if (total.iValue.Replace(",", "") != seltotal.iValue.Replace(",", ""))
            {
                
                  
                this.btn.MsgBox(iMessage.GetTitle("MSG_inc010201f_1", "沖帳金額不符合!"), PageMode.Edit);
                String scriptString1 = "<script language=javascript>\r\n";
                scriptString1 += "document.getElementById('Addbtn').click();\r\n";
                scriptString1 += "</script>\r\n";
                Page.RegisterStartupScript("Check_IsSave_IsNumericType", scriptString1);
                return;
            }
            for (int i = 0; i < grid2.Items.Count; i++)
             {
                 DataGridItem dgItem = grid2.Items[i];

                 sethid = (iTextBox)dgItem.FindControl("sethid");
                 amt = (iTextBoxNumeric)dgItem.FindControl("amt");
                 recchkid = (iTextBox)dgItem.FindControl("recchkid");
                 coursebid = (iTextBox)dgItem.FindControl("coursebid");
                 memo = (iTextBox)dgItem.FindControl("memo1");

                 // The remaining value of a cheque is chkval minus scredit, with NULL read as 0.
                 // Example: chkval 5000 and scredit 3000 leave 2000, so an amt of 2500 is
                 // rejected. A row whose recchkid matches no cheque returns no rows and passes.
                 sSQL = @"Select recchkid,coalesce(chkval,0) - coalesce(scredit,0) from astrecchk where compid = '" + UserProfile.get_Items("compid").ToString() +
                     "' and recchkid='" + sqlQuote(recchkid.iValue) + "'";
                 NpgsqlDataReader dr = (NpgsqlDataReader)baseDataProvider.GetDataReader(sSQL);
                 while (dr.Read())
                 {
                     if (Convert.ToDecimal(dr.GetValue(1)) < Convert.ToDecimal(amt.iValue))
                     {
                         msg = iMessage.GetTitle("MSG_inc010201f_2", "支票" + recchkid.iValue + "超過未沖帳金額!");
                         this.btn.MsgBox(msg, PageMode.Edit);
                         dr.Close();
                         baseDataProvider.Dispose();
                         return;
                     }
                 }
                 dr.Close();

             }//判斷最大需沖額
            baseDataProvider.Dispose();

            // Set once the header is stored: a save that fails after it deletes what it stored.
            bool stored = false;
            try
            {
                // Keeps the first seven characters of the date, the year/month part of the slash
                // format, for the header.
                yymm.iValue = ddate.iValue.Substring(0, 7);
                iAutoID aIDs = new iAutoID();
                aIDs.CompID = UserProfile.get_Items("compid").ToString();
                aIDs.inDate = ddate.iValue.Replace("/", "");
                aIDs.Hid = "OC";
                // The number is fetched again and UpddateHid advances the counter, so the stored
                // hid can differ from the one previewed in beforeadd. hid is set before the header
                // insert so that the header and all child rows share it.
                this.hid.Text = iAutoID.GetAutoID(aIDs).AutoID;
                iAutoID.UpddateHid(aIDs);
                // The header is inserted from the controls in Panel1 under the "inc010201f"
                // schema. The flag is set right after this call, so a failure while generating the
                // number leaves nothing to delete.
                incdb.Insertincorech(Panel1, "inc010201f");
                stored = true;

                for (int i = 0; i < Grid1.Items.Count; i++)
                {
                    DataGridItem dgItem = Grid1.Items[i];
                    ordid1 = (iTextBox)dgItem.FindControl("ordid1");
                    icbodyno = (iTextBox)dgItem.FindControl("icbodyno");
                    incsethid = (iTextBox)dgItem.FindControl("incsethid");
                    scredit = (iTextBoxNumeric)dgItem.FindControl("scredit");
                    createdate = (iTextBox)dgItem.FindControl("createdate");
                    credit = (iTextBoxNumeric)dgItem.FindControl("credit");
                    ncredit = (iTextBoxNumeric)dgItem.FindControl("ncredit");
                    Checkbox1 = (CheckBox)dgItem.FindControl("Checkbox2");
                    // Commas are removed from the posted text so that Convert.ToDecimal and the
                    // iValue reads see plain numbers.
                    credit.Text = credit.Text.Replace(",", ""); scredit.Text = scredit.Text.Replace(",", ""); ncredit.Text = ncredit.Text.Replace(",", "");
                    // A Grid1 row is stored only when it is ticked and its offset is nonzero; an
                    // unticked row with an amount is skipped.
                    if (Convert.ToDecimal(scredit.Text) != 0 && Checkbox1.Checked)
                    {
                        incdb.Insertincorecb(compid.iValue, hid.iValue, custid.iValue, credit.iValue, scredit.iValue, ncredit.iValue,
                            ordid1.Text, icbodyno.Text,createdate.iValue, incsethid.iValue, "0");
                    }
                }

                for (int i = 0; i < grid2.Items.Count; i++)
                {
                    DataGridItem dgItem = grid2.Items[i];
                    sethid = (iTextBox)dgItem.FindControl("sethid");
                    amt = (iTextBoxNumeric)dgItem.FindControl("amt");
                    recchkid = (iTextBox)dgItem.FindControl("recchkid");
                    bankid = (iDropDownInput)dgItem.FindControl("bankid");
                    deptid = (iDropDownInput)dgItem.FindControl("deptid");
                    temphid = (iDropDownInput)dgItem.FindControl("temphid");
                    codeacf = (iDropDownInput)dgItem.FindControl("codeacf");
                    coursebid = (iTextBox)dgItem.FindControl("coursebid");
                    memo = (iTextBox)dgItem.FindControl("memo1");
                    amt.Text = amt.Text.Replace(",", "");
                    // A grid2 line is stored only when it has a payment type in sethid and a
                    // nonzero amount, so the blank row that Addbtn appends is dropped; every line
                    // is tagged "re".
                    if (sethid.Text != "" && Convert.ToDecimal(amt.Text) != 0)
                    {
                        incdb.Insertincorecc(compid.iValue, hid.iValue, sethid.Text,
                            amt.Text, recchkid.Text, bankid.iValue, memo.Text, coursebid.Text, "re", deptid.iValue, "", "");
                    }                   
                }

                fdisable();
                this.btn.MsgBox(iMessage.GetTitle("MSG_inc010201f_3", "沖帳完成!"), PageMode.NoSet);

            }
            catch (Exception erc)
            {
                // Undoes the header insert by deleting hid and compid. The error then shows two
                // messages, first the generic one and then the exception text, and the page stays
                // in Edit mode.
                if (stored)
                    incdb.Delincorech(hid.iValue, compid.iValue);
                this.btn.MsgBox(iMessage.GetTitle("MSG_inc010201f_4", "資料輸入有誤"), PageMode.Edit);
                this.btn.MsgBox(erc.Message, PageMode.Edit);
            }
        }

        /// <summary>
        /// QueryB with all-blank values keeps the unticked rows and appends an empty one. The focus
        /// target is the new last row: DataGrid item i gets the client id ctlNN with NN = i + 2, so
        /// the last of Count rows is Count + 1. For example, 3 rows give "grid2_ctl04_sethid".
        /// Values below 10 are zero-padded to match the two-digit form.
        /// </summary>
        protected void Addbtn_Click(object sender, System.EventArgs e)
        {
            QueryB("", "", "", "", 0, "", "", "", "", "", "", "","","","","");
            
            string cnt;
            int sj = grid2.Items.Count + 1;
            if (sj < 10)
            {
                cnt = "0" + Convert.ToString(sj);
            }
            else
            {
                cnt = Convert.ToString(sj);
            }
            String scriptString = "<script language=javascript>\r\n";
            scriptString += "computecd();\r\n";
            scriptString += "document.getElementById('grid2_ctl" + cnt + "_sethid').focus();\r\n";
            scriptString += "</script>\r\n";
            Page.RegisterStartupScript("ScriptStr_key ", scriptString);
        }

        /// <summary>
        /// The parameters fill the columns in the order CreateDataTable declares them; bankname
        /// goes into the name column. Each call keeps the current unticked rows, appends this row
        /// and rebinds grid2.
        /// </summary>
        private void QueryB(string sethid, string setname, string codeias, string codeiasname,
            decimal amt, string recchkid, string bankid, string bankname, string coursebid,
            string memo, string deptid, string deptname, string temphid, string tempname,
            string codeacf, string acfname)
        {

            // CreateDataTable already holds the carried-forward rows, so the new row is appended
            // last.
            DataTable dt = CreateDataTable("incorecc");
            DataRow newRow;
            newRow = dt.NewRow();
            newRow[0] = sethid;
            newRow[1] = setname;
            newRow[2] = codeias;
            newRow[3] = codeiasname;
            // The decimal is stored in a Double column, the type CreateDataTable gives amt.
            newRow[4] = amt;
            newRow[5] = recchkid;
            newRow[6] = bankid;
            newRow[7] = bankname;
            newRow[8] = coursebid;
            newRow[9] = memo;
            newRow[10] = deptid;
            newRow[11] = deptname;
            newRow[12] = temphid;
            newRow[13] = tempname;
            newRow[14] = codeacf;
            newRow[15] = acfname;
            dt.Rows.Add(newRow);
           
            this.grid2.DataSource = dt;
            this.grid2.DataBind();
            // DataBind has already built the grid items from the table, so disposing the table
            // afterwards does not empty the grid.
            dt.Dispose();
            // Rebinding recreates every grid2 item, so the client-side attributes must be applied
            // again after each bind.
            BindItemClick();

        }

        /// <summary>
        /// Declares the 16 columns in the order that QueryB fills by index, then copies each posted
        /// grid2 row whose Checkbox value is "0". Ticked rows are left out, and that is how
        /// delBtn_Click1 removes lines. temphid, tempname, codeacf and acfname are not copied, so
        /// they stay DBNull in carried rows. Bank and department names are taken from the drop-down
        /// Text so that they survive the rebind.
        /// </summary>
        private DataTable CreateDataTable(string TableName)
        {
            //創建資料集
            DataTable dt = new DataTable(TableName);
            //添加表中的字段
            dt.Columns.Add(new DataColumn("sethid", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("setname", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("codeias", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("codeiasname", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("amt", System.Type.GetType("System.Double")));
            dt.Columns.Add(new DataColumn("recchkid", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("bankid", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("name", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("coursebid", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("memo", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("deptid", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("deptname", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("temphid", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("tempname", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("codeacf", System.Type.GetType("System.String")));
            dt.Columns.Add(new DataColumn("acfname", System.Type.GetType("System.String")));

            for (int i = 0; i < grid2.Items.Count; i++)
            {
                DataRow newRow;
                DataGridItem dgItem = grid2.Items[i];
                iCheckBox Checkbox1 = (iCheckBox)dgItem.FindControl("Checkbox");

                if (Checkbox1.iValue == "0")
                {
                    newRow = dt.NewRow();
                    iTextBox sethid = (iTextBox)dgItem.FindControl("sethid");
                    newRow["sethid"] = sethid.iValue;
                    iTextBox setname = (iTextBox)dgItem.FindControl("setname");
                    newRow["setname"] = setname.iValue;
                    iTextBox codeias = (iTextBox)dgItem.FindControl("codeias");
                    newRow["codeias"] = codeias.iValue;
                    iTextBox codeiasname = (iTextBox)dgItem.FindControl("codeiasname");
                    newRow["codeiasname"] = codeiasname.iValue;
                    iTextBoxNumeric amt = (iTextBoxNumeric)dgItem.FindControl("amt");
                    newRow["amt"] = amt.Text;
                    iTextBox recchkid = (iTextBox)dgItem.FindControl("recchkid");
                    newRow["recchkid"] = recchkid.iValue;
                    iDropDownInput bankid = (iDropDownInput)dgItem.FindControl("bankid");
                    newRow["bankid"] = bankid.iValue;
                    newRow["name"] = bankid.Text;
                    iTextBox coursebid = (iTextBox)dgItem.FindControl("coursebid");
                    newRow["coursebid"] = coursebid.iValue;
                    iTextBox memo1 = (iTextBox)dgItem.FindControl("memo1");
                    newRow["memo"] = memo1.iValue;
                    iDropDownInput deptid = (iDropDownInput)dgItem.FindControl("deptid");
                    newRow["deptid"] = deptid.iValue;
                    newRow["deptname"] = deptid.Text;

                    dt.Rows.Add(newRow);
                }
            }
            return dt;
        }


        /// <summary>
        /// Wires client script per row, using the same ctlNN numbering (item index + 2, zero-padded
        /// below 10). Leaving sethid calls getsetname with that row's four name and code boxes.
        /// Leaving amt reruns computecd. Changing memo1 clicks Addbtn, which appends another row.
        /// </summary>
        private void BindItemClick()
        {
            for (int i = 0; i < grid2.Items.Count; i++)
            {
                DataGridItem dgItem = grid2.Items[i];
                iTextBox sethid, setname, memo1, codeias, codeiasname;
                iTextBoxNumeric amt;
                string sj;
                int j = i + 2;
                if (j < 10) { sj = "0" + Convert.ToString(j); } else { sj = Convert.ToString(j); }
                sethid = (iTextBox)dgItem.FindControl("sethid");
                sethid.Attributes["onblur"] = "getsetname(document.getElementById('grid2_ctl" + sj + "_sethid'),document.getElementById('grid2_ctl" + sj + "_setname')," +
                    "document.getElementById('grid2_ctl" + sj + "_codeias'),document.getElementById('grid2_ctl" + sj + "_codeiasname'))";
                setname = (iTextBox)dgItem.FindControl("setname");
                codeiasname = (iTextBox)dgItem.FindControl("codeiasname");
                setname.Attributes.Add("readonly", "true");
                codeiasname.Attributes.Add("readonly", "true");
                amt = (iTextBoxNumeric)dgItem.FindControl("amt");
                amt.Attributes["onblur"] = "computecd()";
                memo1 = (iTextBox)dgItem.FindControl("memo1");
                memo1.Attributes["onchange"] = "document.getElementById('Addbtn').click();";



            }

        }
        /// <summary>
        /// Rebuilds grid2 from the unticked rows only and appends nothing, so every ticked line
        /// disappears. computecd then recalculates the totals on the client.
        /// </summary>
        protected void delBtn_Click1(object sender, System.EventArgs e)
        {
            DataTable dt = CreateDataTable("incorecc");
            this.grid2.DataSource = dt;
            this.grid2.DataBind();
            dt.Dispose();
            BindItemClick();

            String scriptString1 = "<script language=javascript>\r\n";
            scriptString1 += "computecd();\r\n";
            scriptString1 += "</script>\r\n";
            Page.RegisterStartupScript("Check_IsSave_IsNumericType", scriptString1);
        }
        /// <summary>
        /// Requests the rows for company, customer, date range, order and the current total with
        /// its commas removed. periodtot and seltotal are blanked first so that BindItemClickGrid1
        /// sums from zero instead of adding to older values. Any exception is shown with its full
        /// text and the setup hint.
        /// </summary>
        private void getgrid1()
        {
            try
            {
                Grid1.DataSource = incdb.GetincorecbIncustidDataView(compid.iValue,
                    custid.iValue, ddate1.iValue, ddate2.iValue, ordid.iValue, total.iValue.Replace(",", ""));
                Grid1.DataBind();
                Grid1.Enabled = true;
                periodtot.Text = ""; seltotal.Text = "";
                BindItemClickGrid1();
            }
            catch (Exception E)
            {
                this.btn.MsgBox(iMessage.GetTitle("MSG_inc010201f_5", E.ToString() + "明細資料產生有誤,請檢查是否做了正確的結帳設定"), PageMode.Edit);
            }
        }

        /// <summary>
        /// Clears Grid1 and sets both sums to "0".
        /// </summary>
        private void emptygrid1()
        {
            Grid1.DataSource = null;
            Grid1.DataBind();
            periodtot.iValue = "0";
            seltotal.iValue = "0";
        }
        
        /// <summary>
        /// Clearing grid2 first means that CreateDataTable inside QueryB starts from no posted
        /// rows, and each call then carries forward the rows already bound in this request. Cheque
        /// lines use sethid "1" and codeias "01" and add their remaining value. A positive
        /// fn_subscription adds a "5"/"01" line. A positive fn_reserve adds a "7"/"02" line and is
        /// subtracted. Example: cheques of 3000 and 2000, subscription 500 and reserve 800 give a
        /// total of 4700.
        /// </summary>
        private void getgrid2()//讀支票
        {
            string sSQL;
            decimal tot = 0;
            grid2.DataSource = null;
            grid2.DataBind();


            BaseDataProvider baseDataProvider = DbSelector.GetDbClass();
            sSQL = "Select recchkid,coalesce(chkval,0) - coalesce(scredit,0) from astrecchk " +
                "where compid = '" + UserProfile.get_Items("compid").ToString() + "' and custid='" + sqlQuote(custid.iValue) + "' and coalesce(chkval,0)" +
                " - coalesce(scredit,0) > 0";
            NpgsqlDataReader dr = (NpgsqlDataReader)baseDataProvider.GetDataReader(sSQL);
            while (dr.Read())
            {

                QueryB("1", iMessage.GetTitle("INP_inc010201f_1", "支票"), "01", iMessage.GetTitle("INP_inc010201f_2", "加項"), Convert.ToDecimal(dr.GetValue(1)),
                    Convert.ToString(dr.GetValue(0)), "", "", "", "", "", "", "", "", "", "");
                tot = tot + Convert.ToDecimal(dr.GetValue(1));
            }
            dr.Close();

            sSQL = "select fn_subscription('" + sqlQuote(compid.iValue) + "','" + sqlQuote(custid.iValue) + "','" +  sqlQuote(ordid.iValue) + "')";          
            NpgsqlDataReader xr = (NpgsqlDataReader)baseDataProvider.GetDataReader(sSQL);
            if (xr.Read())
            {
                if (Convert.ToDecimal(xr.GetValue(0)) > 0)
                {
                    QueryB("5", iMessage.GetTitle("INP_inc010201f_3", "預收沖帳"), "01", iMessage.GetTitle("INP_inc010201f_2", "加項"), Convert.ToDecimal(xr.GetValue(0)),
                        "", "", "", "", "", "", "", "", "", "", "");
                    tot = tot + Convert.ToDecimal(xr.GetValue(0));
                }
            }
            xr.Close();
            sSQL = "select fn_reserve('" + sqlQuote(compid.iValue) + "','" + sqlQuote(custid.iValue) + "','" + sqlQuote(ordid.iValue) + "')";          
            NpgsqlDataReader rr = (NpgsqlDataReader)baseDataProvider.GetDataReader(sSQL);
            if (rr.Read())
            {
                if (Convert.ToDecimal(rr.GetValue(0)) > 0)
                {
                    QueryB("7", iMessage.GetTitle("INP_inc010201f_4", "保留沖帳"), "02", iMessage.GetTitle("INP_inc010201f_5", "減項"), Convert.ToDecimal(rr.GetValue(0)),
                        "", "", "", "", "", "", "", "", "", "", "");
                    tot = tot - Convert.ToDecimal(rr.GetValue(0));
                }
            }
rr.Close();
  
            this.total.iValue = Convert.ToString(tot);
            // An empty seltotal is set to "0" so that the decimal conversion for subtotal does not
            // fail.
            if (this.seltotal.Text == "")
            {
                this.seltotal.Text = "0";
            }
            this.subtotal.iValue = Convert.ToString(Convert.ToDecimal(this.total.iValue) - Convert.ToDecimal(this.seltotal.iValue));
        }

        /// <summary>
        /// Starts from the current periodtot and seltotal, with empty values read as 0. Every row
        /// adds its ncredit to periodtot, while rows with a nonzero scredit are ticked and add it
        /// to seltotal. Example: rows with ncredit 1000 and 500 and scredit 1000 and 0 give
        /// periodtot 1500 and seltotal 1000, with only the first row ticked; with total 4700,
        /// subtotal becomes 3700.
        /// </summary>
        private void BindItemClickGrid1()
        {
            if (this.periodtot.Text == "")
            {
                this.periodtot.Text = "0";
            }
            if (this.seltotal.Text == "")
            {
                this.seltotal.Text = "0";
            }
            this.seltotal.Text = this.seltotal.Text.Replace(",", ""); this.periodtot.Text = this.periodtot.Text.Replace(",", "");
            for (int i = 0; i < Grid1.Items.Count; i++)
            {
                DataGridItem dgItem = Grid1.Items[i];

                iTextBoxNumeric scredit, credit, ncredit;
                iTextBox ordid1, incsetname, createdate, icbodyno;
                CheckBox Checkbox1;
                Checkbox1 = (CheckBox)dgItem.FindControl("Checkbox2");
                string cnt;
                // Unlike grid2, this row number is passed to checkscredit unpadded as item index +
                // 2.
                int sj = i + 2;
                cnt = Convert.ToString(sj);
                scredit = (iTextBoxNumeric)dgItem.FindControl("scredit");
                scredit.Attributes["onblur"] = "checkscredit('" + cnt + "')";
                ncredit = (iTextBoxNumeric)dgItem.FindControl("ncredit");
                ncredit.Attributes.Add("readonly", "true");//未沖帳額
                credit = (iTextBoxNumeric)dgItem.FindControl("credit");
                credit.Attributes.Add("readonly", "true");//應收帳款
                incsetname = (iTextBox)dgItem.FindControl("incsetname");
                incsetname.Attributes.Add("readonly", "true");
                createdate = (iTextBox)dgItem.FindControl("createdate");
                createdate.Attributes.Add("readonly", "true");
                ordid1 = (iTextBox)dgItem.FindControl("ordid1");
                ordid1.Attributes.Add("readonly", "true");
                icbodyno = (iTextBox)dgItem.FindControl("icbodyno");
                icbodyno.Attributes.Add("readonly", "true");
                scredit.Text = scredit.Text.Replace(",", ""); ncredit.Text = ncredit.Text.Replace(",", "");

                if (Convert.ToDecimal(scredit.iValue) != 0)
                {
                    Checkbox1.Checked = true;
                    this.seltotal.Text = Convert.ToString(Convert.ToDecimal(this.seltotal.Text) + Convert.ToDecimal(scredit.Text));
                }
                this.periodtot.Text = Convert.ToString(Convert.ToDecimal(this.periodtot.Text) + Convert.ToDecimal(ncredit.Text));
            }
            this.subtotal.iValue = Convert.ToString(Convert.ToDecimal(this.total.iValue) - Convert.ToDecimal(this.seltotal.iValue));
        }

        /// <summary>
        /// Appends the customer to the ordid lookup field so that orders are looked up for that
        /// customer, fills the collector from getempid, and rebuilds grid2 and total. Grid1 is not
        /// reloaded here.
        /// </summary>
        protected void custid_OnSelectedChange(object sender, EventArgs e)
        {
            ordid.FieldID = "ordid&custid=" + custid.iValue;
            empid.iValue = incdb.getempid(UserProfile.get_Items("compid").ToString(), custid.iValue);
            getgrid2();

        }
        /// <summary>
        /// Every startup script in this page except Addbtn's uses the key
        /// "Check_IsSave_IsNumericType". ASP.NET keeps only the first script registered under a key
        /// in a request, so a later script with the same key is dropped.
        /// </summary>
        private void setfocus(string fid)
        {
            String scriptString1 = "<script language=javascript>\r\n";
            scriptString1 += "document.getElementById('" + fid + "').focus();\r\n";
            scriptString1 += "</script>\r\n";
            Page.RegisterStartupScript("Check_IsSave_IsNumericType", scriptString1);
        }

        /// <summary>
        /// Both closing dates are required before any rows are requested.
        /// </summary>
        protected void autobtn_Click(object sender, System.EventArgs e)
        {
            if (ddate1.iValue == "" || ddate2.iValue == "")
            {
                btn.MsgBox(iMessage.GetTitle("MSG_inc010201f_6", "請輸入起迄日期!"), PageMode.Edit);
                setfocus("ddate1");
                return;
            }
            getgrid1();

        }

        /// <summary>
        /// Returns true only when ddate sorts after the company's closeddate, compared as strings,
        /// so both must use the same date format. A NULL column gives '' through coalesce, and a
        /// missing comp row gives null and then "". Any nonempty ddate sorts after "", while an
        /// empty ddate compares equal and returns false.
        /// </summary>
        private bool checkcloseddate(string ddate)
        {
            string strSQL = "";
            strSQL = "select coalesce(closeddate,'') as closeddate from comp where compid='" + sqlQuote(compid.iValue) + "'";
            BaseDataProvider baseDataProvider = DbSelector.GetDbClass();
            object closeddate;
            string closeddates = "";
            closeddate = baseDataProvider.ExecuteScalar(strSQL);
            if (!object.Equals(closeddate, null))
            {
                closeddates = Convert.ToString(closeddate);
            }
            if (ddate.CompareTo(closeddates) <= 0)
            {
                return false; // 資料已經結轉, 字串比較函式, 如結轉日大於等於月底日則回覆失敗
            }
            else
                return true;
        }
        #endregion
        /// <summary>
        /// ConfirmDel is refused when the document date is on or before the closing date, or when
        /// getnextcheck found no setidb row. Save acts only in Add mode; in any other mode it does
        /// nothing.
        /// </summary>
        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {

            switch (btn.ButtonID)
            {
                case iButtonID.ConfirmDel:
                    if (!(checkcloseddate(ddate.iValue)) || (checkcode.iValue == "1"))
                    {
                        this.btn.MsgBox(iMessage.GetTitle("MSG_inc010201f_7", "資料已結轉, 不能刪除！"), PageMode.Edit);
                        return;
                    }
                    else
                    {
                        fdel_incorech();
                    }
                    break;
                case iButtonID.Save:

                    if (btn.PgMode == PageMode.Add)
                    {
                        fsave();
                    }

                    break;
                
                default:
                    break;
            }
        }
    }
}
