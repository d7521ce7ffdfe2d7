/*
 * Serves a vendor payment settlement page. On first load it either opens an existing settlement by
 * its number in hid (fquery, which fills both grids and locks the form) or prepares a new one
 * (beforeadd). While adding, picking a vendor fills grid2 with checks that still hold value and
 * sets the available total, and the detail button fills Grid1 with payables in the ddate1 to
 * ddate2 range, whose ticked amounts make up the settled total. The toolbar's Save runs fsave,
 * which stores a header from Panel1 and rows from both grids only when the two totals match.
 * ConfirmDel deletes the record unless its date is in a closed period or checkcode is "1", and
 * grid rows are rebuilt server-side with client scripts wired on by generated element ids.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.Business;
using Belneren.Web;




namespace INC
{
	public class INC010202f : System.Web.UI.Page
	{
		protected Belneren.Web.UI.WebControls.iMasterFormToolBar btn;
		protected Belneren.Web.UI.WebControls.iPanel Panel1;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_hid;
		protected Belneren.Web.UI.WebControls.iTextBox hid;
		protected Belneren.Web.UI.WebControls.iTextBox compid;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_ddate;
		protected Belneren.Web.UI.WebControls.iSelectDate ddate;
		protected Belneren.Web.UI.WebControls.iTextBox yymm;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_ddate1;
		protected Belneren.Web.UI.WebControls.iSelectDate ddate1;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_ddate2;
		protected Belneren.Web.UI.WebControls.iSelectDate ddate2;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_vendid;
		protected Belneren.Web.UI.WebControls.iDropDownInput vendid;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_empid;
		protected Belneren.Web.UI.WebControls.iDropDownInput empid;
		protected Belneren.Web.UI.WebControls.iDataGrid grid2;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_periodtot;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric periodtot;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_seltotal;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric seltotal;
		protected System.Web.UI.WebControls.Button Addbtn;
		protected System.Web.UI.WebControls.Button delBtn;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_total;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric total;
		protected System.Web.UI.WebControls.Label FD1_inc010202f_subtotal;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric subtotal;
		protected System.Web.UI.WebControls.Button autobtn;
		protected System.Web.UI.WebControls.DataGrid Grid1;
		/// <summary>
		/// getnextcheck fills these three: nextcheck with the empid2 setting for 'OP' or "none",
		/// precheck with the current user id, and checkcode with "0" when that setting exists or
		/// "1" when it doesn't; a checkcode of "1" blocks ConfirmDel in btn_ToolBarClick.
		/// </summary>
		protected Belneren.Web.UI.WebControls.iTextBox nextcheck;
		protected Belneren.Web.UI.WebControls.iTextBox precheck;
		protected Belneren.Web.UI.WebControls.iTextBox checkcode;
		protected Belneren.Web.UI.WebControls.iTextBox allsethid;
		/// <summary>
		/// One data-access instance per page object, used for the settlement header and detail
		/// reads, inserts and deletes.
		/// </summary>
		private SqlIncDb incdb = new SqlIncDb();
		


		protected void Page_Load(object sender, System.EventArgs e)
		{ 
			// compid is refreshed from the user profile on every request, postbacks included, and
			// the SQL built in this page filters by it.
			compid.Text =Belneren.Web.Business.UserProfile.get_Items("compid").ToString();
			if (!IsPostBack)
			{
				btn.DataContainer =Panel1;
				btn.DataSchema = "INC010202f";
				AccessRight.SetUserRight(btn);
				apinit();
				allsethid.iValue = incdb.GetAllsethid(Belneren.Web.Business.UserProfile.get_Items("compid").ToString(),"pa");
				// Grid1 stays disabled until the detail button fills it through getgrid1.
				Grid1.Enabled = false;
	 
				// Any first request without npg=newload opens the record named by hid in read-only
				// form; fdel_incorech transfers here with npg=newload, which starts a new record
				// instead.
				if(Request.QueryString["npg"]!="newload")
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
		/// Marks the four total boxes readonly in the browser, so they change only through server
		/// code and client scripts, and sets every label, button and grid header from message
		/// titles, the second argument being the default text. Column indexes here must match the
		/// column order of the grids; grid2 column 0 gets no header.
		/// </summary>
		private void apinit(){
			periodtot.Attributes.Add("readonly","true"); 
			seltotal.Attributes.Add("readonly","true"); 
			total.Attributes.Add("readonly","true"); 
			subtotal.Attributes.Add("readonly","true");
			FD1_inc010202f_hid.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_hid","單號");
			FD1_inc010202f_ddate.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_ddate","日期");
			FD1_inc010202f_ddate1.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_ddate1","結帳日起");
			FD1_inc010202f_ddate2.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_ddate2","結帳日迄");
			FD1_inc010202f_vendid.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_vendid","廠商代碼");
			FD1_inc010202f_empid.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_empid","付款人");
			FD1_inc010202f_periodtot.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_periodtot","本期應付");
			FD1_inc010202f_seltotal.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_seltotal","沖帳金額");
			FD1_inc010202f_total.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_total","可沖帳額");
			FD1_inc010202f_subtotal.Text=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_subtotal","沖帳餘額");
			Addbtn.Text=Belneren.Web.Utility.iMessage.GetTitle("BTN_inc010202f_addbtn","新增付款");
			delBtn.Text=Belneren.Web.Utility.iMessage.GetTitle("BTN_inc010202f_delbtn","刪除付款");
			autobtn.Text=Belneren.Web.Utility.iMessage.GetTitle("BTN_inc010202f_autobtn","沖帳明細");
			grid2.Columns[1].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_skb","付款別");
			grid2.Columns[2].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_samt","金額");
			grid2.Columns[3].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_pjhid","單據號碼");
			grid2.Columns[4].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_bank","銀行");
			grid2.Columns[5].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_mskm","明細科目");
			grid2.Columns[6].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_deptid","部門");
			grid2.Columns[7].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_memo","備註");
			Grid1.Columns[0].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_byddb","異動單別");
			Grid1.Columns[1].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_bddate","結帳日期");
			Grid1.Columns[2].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_bhid","單號");
			Grid1.Columns[3].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_bbodyno","序號");
			Grid1.Columns[4].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_bcredit","應付帳款");
			Grid1.Columns[5].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_bncredit","未付金額");
			Grid1.Columns[6].HeaderText=Belneren.Web.Utility.iMessage.GetTitle("FD1_inc010202f_bscredit","沖帳金額");
		}
		
		/// <summary>
		/// Prepares a new record: today's date, a number built from company, date without slashes
		/// and prefix "OP", focus on the start date, and the check settings from getnextcheck.
		/// fsave generates the number again at save time, so the one shown here is replaced before
		/// storing.
		/// </summary>
		protected void beforeadd() { /// 新增功能要做的事
			ddate.iValue=Belneren.Web.Utility.iDateFunctions.Today();
			iAutoID AutoID = new iAutoID();
			AutoID.CompID=Belneren.Web.Business.UserProfile.get_Items("compid").ToString();
			AutoID.inDate=(ddate.iValue).Replace("/",""); //把日期的"/"去除
			AutoID.Hid="OP";
			hid.Text=Belneren.Web.Business.iAutoID.GetAutoID(AutoID).AutoID;
			setfocus("ddate1");
			getnextcheck();
		}
		/// <summary>
		/// LIMIT 1 means that if several setidb rows match, only one of them is used, with no order
		/// given; the reader and provider are closed before returning.
		/// </summary>
		private void getnextcheck() {
			string sql;
			
			sql ="select empid2 from setidb where  hid='OP' and compid = '"+sqlquote(compid.iValue)+"' LIMIT 1";
                
			Belneren.Web.DataAccess.BaseDataProvider db=Belneren.Web.DataAccess.DbSelector.GetDbClass();
			Npgsql.NpgsqlDataReader myReader=(Npgsql.NpgsqlDataReader)db.GetDataReader(sql);
			
			if(myReader.Read() == true)
			{
				nextcheck.iValue=Convert.ToString(myReader.GetValue(0));
				precheck.iValue=Belneren.Web.Business.UserProfile.get_Items("userid").ToString();
				checkcode.iValue="0";
			}
			else
			{
				checkcode.iValue="1";
				nextcheck.iValue="none";
				precheck.iValue=Belneren.Web.Business.UserProfile.get_Items("userid").ToString();
				
			}
			myReader.Close();
			db.Dispose();
		}
		  
		/// <summary>
		/// Deletes the header for the current hid and company and empties Grid1, then
		/// Server.Transfer restarts the page with npg=newload, so the same request ends on a fresh
		/// new-record form and nothing after the transfer runs.
		/// </summary>
		protected void fdel_incorech() {
			incdb.Delincpayh(hid.Text,compid.Text);
			Grid1.DataSource=null;
			Grid1.DataBind();
			Server.Transfer("INC010202f.aspx?npg=newload");
		}
		
		/// <summary>
		/// Doubles single quotes so a value stays inside a quoted SQL literal, e.g. ab'c becomes
		/// ab''c; null is passed through, and string concatenation then adds nothing for it.
		/// </summary>
		private static string sqlquote(string value) {
			return value == null ? value : value.Replace("'","''");
		}
		
		/// <summary>
		/// Loads the record in hid for display: the vendor box shows its short name with the code
		/// in brackets, empid shows the user name, Grid1 gets the stored payable rows and grid2 the
		/// stored payment rows of kind "pa". Each name lookup overwrites Text only when the scalar
		/// is not DBNull, and one provider serves all lookups until it is disposed after the loop.
		/// </summary>
		protected void fquery() {
			string strsql;
			
			strsql ="select shortname || '(' || vendid || ')' from vend where vendid = '"+sqlquote(vendid.iValue)+"'";
			Belneren.Web.DataAccess.BaseDataProvider db=Belneren.Web.DataAccess.DbSelector.GetDbClass();
		object  obj =db.ExecuteScalar(strsql);
				
			if (!(obj is System.DBNull)){
				vendid.Text =Convert.ToString(obj);
			}
			obj=null;
			
			strsql ="select uname from apuser where userid='"+sqlquote(empid.iValue)+"'";
			object  obj1 =db.ExecuteScalar(strsql);
				
			if (!(obj1 is System.DBNull)){
				empid.Text =Convert.ToString(obj1);
			}
			obj1=null;
			
			Grid1.DataSource =incdb.GetincpaybDataView(hid.Text,compid.Text);
			Grid1.DataBind();			
			
			grid2.DataSource =incdb.GetincoreccDataView(hid.Text,compid.Text,"pa");
			grid2.DataBind();

			// Bound payment rows carry ids only; the bank and department names are looked up per
			// row and written to each dropdown's Text, leaving iValue as the id.
			foreach (System.Web.UI.WebControls.DataGridItem item1 in grid2.Items){	
					
				strsql ="select name from bank where bankid='"+sqlquote(((Belneren.Web.UI.WebControls.iDropDownInput)item1.FindControl("bankid")).iValue) +"'";
			object  obj2 =db.ExecuteScalar(strsql);
				
				if (!(obj2 is System.DBNull)){
					((Belneren.Web.UI.WebControls.iDropDownInput)item1.FindControl("bankid")).Text =Convert.ToString(obj2);
				}
				 
				 strsql ="select name from dept where deptid='"+sqlquote(((Belneren.Web.UI.WebControls.iDropDownInput)item1.FindControl("deptid")).iValue) +"'";
			object  obj3 =db.ExecuteScalar(strsql);
				
				if (!(obj3 is System.DBNull)){
					((Belneren.Web.UI.WebControls.iDropDownInput)item1.FindControl("deptid")).Text =Convert.ToString(obj3);
				}
			}
			db.Dispose();
			
			// seltotal is shown equal to total, the same equality fsave demands before storing,
			// and the form is then locked.
			seltotal.iValue=total.iValue;
			fdisable();
		}
		
		/// <summary>
		/// Locks every input and the three action buttons; vendid is made ReadOnly rather than
		/// disabled. Runs after a query and after a successful save.
		/// </summary>
		protected void fdisable() {
			ddate.Enabled=false;
			ddate1.Enabled=false;
			ddate2.Enabled=false;
			empid.Enabled=false;
			periodtot.Enabled=false;
			total.Enabled=false;
			seltotal.Enabled=false;
			Grid1.Enabled=false;
			grid2.Enabled=false;
			vendid.ReadOnly=true;
			autobtn.Enabled=false;
			Addbtn.Enabled=false;
			delBtn.Enabled=false;
		}
		
		/// <summary>
		/// Empties and disables Grid1.
		/// </summary>
		private void fempty() {
				Grid1.Enabled=false;	
				Grid1.DataSource =null;
				Grid1.DataBind();
		}
		
		
		
		/// <summary>
		/// Stores a new settlement only when total and seltotal are equal as strings after removing
		/// commas, so "5,000" and "5000" match but "5000" and "5000.00" do not.
		/// </summary>
		private void fsave() {///其實存檔
			if (total.iValue.Replace(",","") != seltotal.iValue.Replace(",",""))//檢查沖帳金額和可沖帳金額是否相等
			{
				btn.MsgBox(Belneren.Web.Utility.iMessage.GetTitle("MSG_inc010202f_1","沖帳金額不符合!"), Belneren.Web.PageMode.Add);
				return;
			}
			
		// Set once the header is stored: a save that fails after it deletes what it stored.
		bool stored = false;
		// Any exception below, including a FormatException from an empty amount box, lands in the
		// catch, which deletes the header only if it was already inserted.
		try{	
			
			
			// yymm takes the first seven characters of ddate and is set before the header insert
			// reads Panel1; a ddate shorter than seven characters throws here, before anything is
			// stored.
			yymm.iValue=ddate.iValue.Substring(0,7);
			
			// A fresh number is generated from the same company, date and prefix as in beforeadd,
			// replacing the one in hid, and UpddateHid is called with the same settings before the
			// header is inserted.
			iAutoID AutoID_update = new iAutoID();
			AutoID_update.CompID=Belneren.Web.Business.UserProfile.get_Items("compid").ToString();
			AutoID_update.inDate=(ddate.iValue).Replace("/",""); //把日期的"/"去除
			AutoID_update.Hid="OP";
			hid.Text=Belneren.Web.Business.iAutoID.GetAutoID(AutoID_update).AutoID;
			Belneren.Web.Business.iAutoID.UpddateHid(AutoID_update);
			
			////存表頭檔;
			incdb.Insertincorech(Panel1,"INC010202f");
			stored = true;
			//////存po付款進明細檔///
			
			for(int i=0;i<Grid1.Items.Count;i++){
				System.Web.UI.WebControls.DataGridItem item1;
				Belneren.Web.UI.WebControls.iTextBox ordid1,icbodyno,sethid,createdate,memo;
				Belneren.Web.UI.WebControls.iTextBoxNumeric scredit,credit,ncredit;
				System.Web.UI.WebControls.CheckBox Checkbox2;
				item1=Grid1.Items[i];
				
				ordid1 =(Belneren.Web.UI.WebControls.iTextBox)item1.FindControl("ordid1");
				icbodyno =(Belneren.Web.UI.WebControls.iTextBox)item1.FindControl("icbodyno");
				sethid =(Belneren.Web.UI.WebControls.iTextBox)item1.FindControl("incsethid");
				scredit =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item1.FindControl("scredit");
				createdate =(Belneren.Web.UI.WebControls.iTextBox)item1.FindControl("createdate");
				credit =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item1.FindControl("credit");
				ncredit =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item1.FindControl("ncredit");
				Checkbox2 =(System.Web.UI.WebControls.CheckBox)item1.FindControl("Checkbox2");

				// Commas are removed in the boxes themselves so the stored values are plain
				// numbers like 5000 rather than 5,000.
				credit.Text=credit.Text.Replace(",","");
				scredit.Text=scredit.Text.Replace(",","");
				ncredit.Text=ncredit.Text.Replace(",","");

				if (icbodyno.Text==""){
						icbodyno.Text="0";
				}
			
				// A payable row is stored only when ticked and its settled amount is nonzero; an
				// empty scredit makes Convert.ToDecimal throw, which sends the save to the catch.
				if ((Convert.ToDecimal(scredit.Text)!=0) &&  Checkbox2.Checked){ //付款金額至少有一筆才存
				incdb.Insertincpayb(compid.iValue,hid.Text,vendid.iValue,credit.Text,scredit.Text,ncredit.Text,ordid1.Text,icbodyno.Text,createdate.Text,sethid.Text);
				}     
			}
			//////存沖帳明細檔///
			for(int i=0;i<grid2.Items.Count;i++){
				System.Web.UI.WebControls.DataGridItem item2;
				Belneren.Web.UI.WebControls.iTextBox sethid,temphid,coursebid,memo1,recchkid;
				Belneren.Web.UI.WebControls.iTextBoxNumeric amt;
				Belneren.Web.UI.WebControls.iDropDownInput bankid,deptid;
				item2=grid2.Items[i];
				
				sethid =(Belneren.Web.UI.WebControls.iTextBox)item2.FindControl("sethid");
				amt=(Belneren.Web.UI.WebControls.iTextBoxNumeric)item2.FindControl("amt");
				recchkid =(Belneren.Web.UI.WebControls.iTextBox)item2.FindControl("recchkid");
				bankid =(Belneren.Web.UI.WebControls.iDropDownInput)item2.FindControl("bankid");
				deptid =(Belneren.Web.UI.WebControls.iDropDownInput)item2.FindControl("deptid");
				coursebid =(Belneren.Web.UI.WebControls.iTextBox)item2.FindControl("coursebid");
				memo1 =(Belneren.Web.UI.WebControls.iTextBox)item2.FindControl("memo1");

				amt.Text=amt.Text.Replace(",","");

                // A payment row is stored, tagged "pa", only when it has a kind in sethid and a
                // nonzero amount, so blank rows added by Addbtn are skipped.
                if (sethid.Text!="" && (Convert.ToDecimal(amt.Text) !=0)){
                    incdb.Insertincorecc(compid.iValue,hid.iValue,sethid.Text ,amt.Text ,recchkid.Text,bankid.iValue,memo1.iValue,coursebid.Text, "pa" ,deptid.iValue,"","");
                }
			}
			
			// On success the form is locked and the message is shown with PageMode.Edit, whereas
			// the mismatch message kept PageMode.Add.
			fdisable();
			btn.MsgBox(Belneren.Web.Utility.iMessage.GetTitle("MSG_inc010202f_2","沖帳完成!"), Belneren.Web.PageMode.Edit);
		}//try

			catch(Exception exce)
			{
			// Only the header is deleted here, by hid and company; the message shown is the
			// exception text.
			if (stored)
				incdb.Delincpayh(hid.Text,compid.iValue);
			btn.MsgBox(exce.Message); //執行失敗：顯示異常信息
			}
		}
		//新增付款 ///////////
		protected void Addbtn_Click(object sender, System.EventArgs e)
		{
			int mtc;
			string mtct;
			string strScript;
			// The new row lands at index grid2.Items.Count when every current row is kept, and
			// BindItemClick numbers client ids from 02, so the id is count + 2 padded to two
			// digits: with 3 rows the new box is grid2_ctl05_sethid.
			mtc=grid2.Items.Count + 2;
			if (mtc < 10) {
				mtct = "0" + Convert.ToString(mtc);
			}
			else
			{
				mtct =Convert.ToString(mtc);
			}
			QueryB("","","","",0,"","","","","","","","","","","");
			strScript ="<script language=javascript>\r\n";
			strScript +="document.getElementById('grid2_ctl" + mtct + "_sethid').focus();\r\n";
			strScript +="</script>\r\n";
			// Startup scripts on this page share the key Check_IsSave_IsNumericType, and ASP.NET
			// keeps only the first script registered under a key in a request.
			Page.RegisterStartupScript("Check_IsSave_IsNumericType",strScript);
			
		}
		/// <summary>
		/// Appends one row to grid2: CreateDataTable copies the rows that stay, and the new row's
		/// values go in by column position, so the argument order must match the column order
		/// there. The grid is rebound and handlers reattached, since rebinding recreates the row
		/// controls; the last four columns are filled only for this new row.
		/// </summary>
		private void QueryB(string sethid,string setname,string codeias,string codeiasname,decimal amt,string recchkid,string bankid,string bankname,string coursebid,string memo,string deptid,string deptname,string temphid,string codeacf,string tempname,string acfname) {
			System.Data.DataTable dataTable =CreateDataTable("incorecc");
			DataRow dataRow = dataTable.NewRow();
			dataRow[0]=sethid;
			dataRow[1]=setname;
			dataRow[2]=codeias;
			dataRow[3]=codeiasname;
			dataRow[4]=amt;
			dataRow[5]=recchkid;
			dataRow[6]=bankid;
			dataRow[7]=bankname;
			dataRow[8]=coursebid;
			dataRow[9]=memo;
			dataRow[10]=deptid;
			dataRow[11]=deptname;
			dataRow[12]=temphid;
			dataRow[13]=codeacf;
			dataRow[14]=tempname;
			dataRow[15]=acfname;
			dataTable.Rows.Add(dataRow);
			grid2.DataSource = dataTable;            
			grid2.DataBind();
			dataTable.Dispose();
			BindItemClick();
		}
		
		/// <summary>
		/// Builds an empty table with the sixteen columns used for grid2 rows, then copies each
		/// current grid2 row whose Checkbox reads "0"; rows reading anything else are left out,
		/// which is how delBtn_Click removes ticked rows. Bank and department names travel in
		/// "name" and "deptname" from the dropdown Text, and the amount is taken from the box text.
		/// </summary>
		private DataTable CreateDataTable(string TableName){
			DataTable dataTable = new DataTable(TableName);
			dataTable.Columns.Add(new DataColumn("sethid", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("setname", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("codeias", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("codeiasname", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("amt", System.Type.GetType("System.Double")));
			dataTable.Columns.Add(new DataColumn("recchkid", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("bankid", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("name", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("coursebid", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("memo", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("deptid", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("deptname", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("temphid", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("codeacf", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("tempname", System.Type.GetType("System.String")));
			dataTable.Columns.Add(new DataColumn("acfname", System.Type.GetType("System.String")));
			
			for(int i=0;i<grid2.Items.Count;i++)
			{
				System.Web.UI.WebControls.DataGridItem item =grid2.Items[i];
				Belneren.Web.UI.WebControls.iCheckBox Checkbox =(Belneren.Web.UI.WebControls.iCheckBox)item.FindControl("Checkbox");
				if (Checkbox.iValue =="0")
				{
					DataRow dataRow = dataTable.NewRow();
					Belneren.Web.UI.WebControls.iTextBox sethid =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("sethid");
					dataRow["sethid"] = sethid.iValue;
					Belneren.Web.UI.WebControls.iTextBox setname =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("setname");
					dataRow["setname"] = setname.iValue;
					Belneren.Web.UI.WebControls.iTextBox codeias =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("codeias");
					dataRow["codeias"] = codeias.iValue;
					Belneren.Web.UI.WebControls.iTextBox codeiasname =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("codeiasname");
					dataRow["codeiasname"] = codeiasname.iValue;
					Belneren.Web.UI.WebControls.iTextBoxNumeric amt =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item.FindControl("amt");
					dataRow["amt"] = amt.Text;
					Belneren.Web.UI.WebControls.iTextBox recchkid =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("recchkid");
					dataRow["recchkid"] = recchkid.iValue;
					Belneren.Web.UI.WebControls.iDropDownInput bankid =(Belneren.Web.UI.WebControls.iDropDownInput)item.FindControl("bankid");
					dataRow["bankid"] = bankid.iValue;
					dataRow["name"] = bankid.Text;
					Belneren.Web.UI.WebControls.iTextBox coursebid =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("coursebid");
					dataRow["coursebid"] = coursebid.iValue;
					Belneren.Web.UI.WebControls.iTextBox memo1 =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("memo1");
					dataRow["memo"] = memo1.iValue;
					Belneren.Web.UI.WebControls.iDropDownInput deptid =(Belneren.Web.UI.WebControls.iDropDownInput)item.FindControl("deptid");
					dataRow["deptid"] = deptid.iValue;
					dataRow["deptname"] = deptid.Text;
					dataTable.Rows.Add(dataRow);
				}
			}
			return dataTable;
		}
		/// <summary>
		/// Row i gets client ids grid2_ctlNN with NN = i + 2 padded to two digits, so row 0 is
		/// ctl02 and row 8 is ctl10. Leaving sethid calls getsetname to fill setname, codeias and
		/// codeiasname of that row, leaving amt calls computecd, and changing memo1 clicks Addbtn,
		/// so a new row follows each memo edit.
		/// </summary>
		private void BindItemClick(){
			for( int i=0 ; i<grid2.Items.Count ; i++ ){
				int mtc;
				string mtct;
				mtc=i+2;
				if (mtc < 10) {
					mtct = "0" + Convert.ToString(mtc);
				}
				else
				{
					mtct = Convert.ToString(mtc);
				}
				System.Web.UI.WebControls.DataGridItem item =grid2.Items[i];
				Belneren.Web.UI.WebControls.iTextBox sethid =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("sethid");
				sethid.Attributes["onblur"] = "getsetname(document.getElementById('grid2_ctl" + mtct + "_sethid'),document.getElementById('grid2_ctl" + mtct + "_setname'),document.getElementById('grid2_ctl" + mtct + "_codeias'),document.getElementById('grid2_ctl" + mtct + "_codeiasname'))";
				Belneren.Web.UI.WebControls.iTextBox setname =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("setname");
				setname.Attributes.Add("readonly","true"); 
				Belneren.Web.UI.WebControls.iTextBox codeiasname =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("codeiasname");
				codeiasname.Attributes.Add("readonly","true");
				Belneren.Web.UI.WebControls.iTextBoxNumeric amt =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item.FindControl("amt");
				amt.Attributes["onblur"] = "computecd()";
				Belneren.Web.UI.WebControls.iTextBox recchkid =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("recchkid");
				Belneren.Web.UI.WebControls.iTextBox memo1 =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("memo1");
				memo1.Attributes["onchange"] = "document.getElementById('Addbtn').click();";
			}
		}
		//刪除付款//////////
		protected void delBtn_Click(object sender, System.EventArgs e){
			string strScript;
			DataTable dataTable =CreateDataTable("incorecc");
			grid2.DataSource = dataTable;            
			grid2.DataBind();
			dataTable.Dispose();
			BindItemClick();
			strScript ="<script language=javascript>\r\n";
			strScript +="computecd();\r\n";
			strScript +="</script>\r\n";
			Page.RegisterStartupScript("Check_IsSave_IsNumericType",strScript);
		}
		
		/// <summary>
		/// Replaces grid2 with the vendor's checks in astpaychk that still have value, chkval minus
		/// scredit above zero with nulls as 0. grid2 is bound empty first and each read calls
		/// QueryB, which rebuilds from what grid2 shows and appends one row, so rows build up one
		/// per check, each a "1"/"01" entry with the remaining value as amount and paychkid in
		/// recchkid.
		/// </summary>
		private void getgrid2() {
			string strsql;
			decimal tot=0;
			Belneren.Web.DataAccess.BaseDataProvider db =Belneren.Web.DataAccess.DbSelector.GetDbClass();
			grid2.DataSource= null;
			grid2.DataBind();
			
			strsql ="Select paychkid,coalesce(chkval,0) - coalesce(scredit,0) ";
			strsql +=" from astpaychk";
			strsql +=" where compid = '"+Belneren.Web.Business.UserProfile.get_Items("compid").ToString()+"'" ;
			strsql +=" and vendid='"+sqlquote(vendid.iValue)+"'";
			strsql +=" and coalesce(chkval,0) - coalesce(scredit,0) > 0";
			Npgsql.NpgsqlDataReader myReader=(Npgsql.NpgsqlDataReader)db.GetDataReader(strsql);
			while(myReader.Read() == true)
			{
				QueryB("1",Belneren.Web.Utility.iMessage.GetTitle("INP_inc010202f_1","支票"),"01",Belneren.Web.Utility.iMessage.GetTitle("INP_inc010202f_2","加項"),Convert.ToDecimal(myReader.GetValue(1)),Convert.ToString(myReader.GetValue(0)),"","","","","","","","","","");
				tot=tot + Convert.ToDecimal(myReader.GetValue(1));
			}
			myReader.Close();
			// total is the sum of remaining values and subtotal is total minus seltotal: checks
			// with 3000 and 2000 left give total 5000, and with seltotal 1200 subtotal is 3800.
			total.iValue=Convert.ToString(tot);
			subtotal.iValue=Convert.ToString(Convert.ToDecimal((total.iValue))-Convert.ToDecimal((seltotal.iValue)));
		}
		
		/// <summary>
		/// Fills Grid1 with the vendor's payable rows for the ddate1 to ddate2 range, passing total
		/// without commas; periodtot and seltotal are emptied so BindItemClickGrid1 sums them again
		/// from zero. A failure is reported with the exception text and a hint to check the
		/// settlement settings.
		/// </summary>
		private void getgrid1() {
			
		  try{
			  Grid1.DataSource = incdb.GetincpaybInvendidDataView(compid.iValue, vendid.iValue, ddate1.iValue, ddate2.iValue,"",total.iValue.Replace(",",""));
							   
			  Grid1.DataBind();
			  Grid1.Enabled=true;
			  periodtot.Text="";
			  seltotal.Text="";
			  BindItemClickGrid1();
		  }
		  catch(Exception exce)
		  {
			btn.MsgBox(Belneren.Web.Utility.iMessage.GetTitle("MSG_inc010202f_3",exce.ToString() +"明細資料產生有誤,請檢查是否做了正確的結帳設定")); //執行失敗：顯示異常信息
		  }
		}
		
		/// <summary>
		/// Wires client handlers and recomputes totals: row i's checkbox calls computeseltotal and
		/// its scredit calls checkscredit(i + 2), unpadded unlike grid2's ids. Ticked rows with
		/// nonzero settled amounts add to seltotal, every unpaid amount adds to periodtot, and
		/// subtotal is total minus seltotal. Example: unpaid 1000 and 500, settled 400 and 0, total
		/// 5000 give periodtot 1500, seltotal 400 with the first row ticked, subtotal 4600.
		/// </summary>
		private void BindItemClickGrid1(){

			// Empty boxes start at 0 and lose their commas so Convert.ToDecimal can add to them.
			if (periodtot.Text=="")
			{periodtot.Text="0";}
			if (seltotal.Text=="")
			{seltotal.Text="0";}
			
			seltotal.Text=seltotal.Text.Replace(",","");
			periodtot.Text=periodtot.Text.Replace(",","");
			
			for( int i=0 ; i<Grid1.Items.Count ; i++ ){
				int mtc;
				string mtct;
				mtc=i+2;
				mtct =Convert.ToString(mtc);
				System.Web.UI.WebControls.DataGridItem item =Grid1.Items[i];
				System.Web.UI.WebControls.CheckBox Checkbox2 =(System.Web.UI.WebControls.CheckBox)item.FindControl("Checkbox2");
				Checkbox2.Attributes["onclick"] = "computeseltotal()";
				Belneren.Web.UI.WebControls.iTextBoxNumeric scredit =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item.FindControl("scredit");
				scredit.Attributes["onblur"] = "checkscredit("+ mtct +")";
				Belneren.Web.UI.WebControls.iTextBoxNumeric ncredit =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item.FindControl("ncredit");
				Checkbox2 =(System.Web.UI.WebControls.CheckBox)item.FindControl("Checkbox2");
				Belneren.Web.UI.WebControls.iTextBox incsetname =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("incsetname");
				incsetname.Attributes.Add("readonly","true");
				Belneren.Web.UI.WebControls.iTextBox createdate =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("createdate");
				createdate.Attributes.Add("readonly","true");
				Belneren.Web.UI.WebControls.iTextBox ordid1 =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("ordid1");
				ordid1.Attributes.Add("readonly","true");
				Belneren.Web.UI.WebControls.iTextBox icbodyno =(Belneren.Web.UI.WebControls.iTextBox)item.FindControl("icbodyno");
				icbodyno.Attributes.Add("readonly","true");
				Belneren.Web.UI.WebControls.iTextBoxNumeric credit =(Belneren.Web.UI.WebControls.iTextBoxNumeric)item.FindControl("credit");
				credit.Attributes.Add("readonly","true");
				ncredit.Attributes.Add("readonly","true");
				scredit.Text=scredit.Text.Replace(",","");
				ncredit.Text=ncredit.Text.Replace(",","");
				
				if (Convert.ToDecimal(scredit.iValue) != 0)
				{
					Checkbox2.Checked=true;
					seltotal.Text=Convert.ToString(Convert.ToDecimal(seltotal.Text) + Convert.ToDecimal(scredit.Text));
				}
				periodtot.Text=Convert.ToString(Convert.ToDecimal(periodtot.Text) + Convert.ToDecimal( ncredit.Text));
			}
			subtotal.iValue=Convert.ToString(Convert.ToDecimal(total.iValue)-Convert.ToDecimal(seltotal.iValue));
		}
		///自動帶出廠商的可付款金額///////////
		protected void vendid_OnSelectedChange(object sender, System.EventArgs e) {

			// Picking a vendor reloads grid2 and the available total for that vendor.
			getgrid2();		
		}
		
		/// <summary>
		/// Focuses an element by id once the page loads in the browser; it shares the script key
		/// with the other startup scripts, so only the first one registered in a request runs.
		/// </summary>
		private void setfocus(string fid){
			string strScript;
			 //秀出記錄設定焦點
			strScript="<script language=javascript>\r\n";
			strScript += "document.getElementById('" + fid + "').focus();\r\n";
			strScript +="</script>\r\n";
			Page.RegisterStartupScript("Check_IsSave_IsNumericType",strScript);
		 }
		
		protected void autobtn_Click(object sender, System.EventArgs e){

			 // Both range dates are needed before Grid1 is filled; otherwise the user is told and
			 // the start date gets focus.
			 if (ddate1.iValue == "" || ddate2.iValue == "" ){
				btn.MsgBox(Belneren.Web.Utility.iMessage.GetTitle("MSG_inc010202f_4","請輸入起迄日期!"));
				setfocus("ddate1");
			  			  
				return;
			}
			
			getgrid1();
		}
		///檢查該次付款之結帳日期是不是在已結轉期間內
		private bool checkcloseddate(string ddate) {
			// Returns true only when ddate sorts after the company's closeddate; an empty
			// closeddate, or no value at all, lets any nonempty date pass. The comparison is on
			// strings, so it follows date order only when both use the same zero-padded year,
			// month, day form.
			string sql="";
			//得到最後結轉日期

		  sql="select coalesce(closeddate,'') as closeddate from comp where compid='"+sqlquote(compid.iValue)+"'";
			   Belneren.Web.DataAccess.BaseDataProvider db=Belneren.Web.DataAccess.DbSelector.GetDbClass();
			object obj=db.ExecuteScalar(sql);
			string closeddate ="";
			if (!(obj is System.DBNull)) {			
				closeddate =Convert.ToString(obj);
			}
		   
			
			if(ddate.CompareTo(closeddate) <= 0) {
				return false;
			}
			return true;
		}
		
		
		
		/// <summary>
		/// Only ConfirmDel and Save are handled. Delete goes ahead only when the date is after the
		/// closed date and checkcode is not "1", otherwise the user is told the data is already
		/// closed; Save runs fsave only in Add mode.
		/// </summary>
		protected void btn_ToolBarClick(object sender, System.EventArgs e) {
			switch(btn.ButtonID) 
			{
			case iButtonID.ConfirmDel:
				if (!(checkcloseddate(ddate.iValue) && checkcode.iValue != "1")){
					btn.MsgBox(Belneren.Web.Utility.iMessage.GetTitle("MSG_inc010202f_5","資料已結轉, 不能刪除！"));
					return;
				}
				fdel_incorech();
										
				break;
			case iButtonID.Save:
				if (btn.PgMode==Belneren.Web.PageMode.Add) //新增存檔程式
				{
					fsave();
				}
				
				break;
			}
		}
		
	}
}
