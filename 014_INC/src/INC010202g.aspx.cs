/*
 * Lists incpayh documents for the logged-in user's company in Grid1, filtered by a date range and
 * a vendor range. The user can tick rows and delete them. myinit sets the labels and column
 * headers on every request. btnquery re-reads the filter controls and rebinds each time the user
 * queries, pages or searches. deletegrid removes the ticked rows in one transaction and then
 * rebinds, so the grid shows what remains.
 */
using System;
using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Utility;


namespace INC
{
	public class INC010202g : System.Web.UI.Page	
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.UI.WebControls.iMasterGridToolBar btn;
		protected System.Web.UI.WebControls.Label FQ_INC010202g_ddate;
		protected Belneren.Web.UI.WebControls.iSelectDate begddate;
		protected Belneren.Web.UI.WebControls.iSelectDate endddate;
		protected System.Web.UI.WebControls.Label FQ_INC010202g_vend;
		protected Belneren.Web.UI.WebControls.iTextBox begvendid;
		protected Belneren.Web.UI.WebControls.iTextBox endvendid;
		protected Belneren.Web.UI.WebControls.iDataGrid Grid1;

		private SqlIncDb incdb = new SqlIncDb();

		protected void Page_Load(object sender, System.EventArgs e)
		{
			if(!IsPostBack)
			{
				BaseDataProvider dbClass = DbSelector.GetDbClass();
				btn.DataSchema="inc010202g";
				AccessRight.SetUserRight(btn);
				// On first load the end date defaults to today, and the begin date is left as the
				// control gives it.
				endddate.iValue	=	iDateFunctions.Today();
			}
			// Runs on postbacks too, so labels and headers are set again on every request.
			myinit();
		}
		private void myinit()
		{
			FQ_INC010202g_ddate.Text  = iMessage.GetTitle("FQ_INC010202g_ddate","起迄日期" );
			FQ_INC010202g_vend.Text  = iMessage.GetTitle("FQ_INC010202g_vend","起迄厂商" );
			// Header indexes 0 to 5 must match the column order in the grid markup.
			Grid1.Columns[0].HeaderText=iMessage.GetTitle("FD1_inc010202g_choose","選擇" );
			Grid1.Columns[1].HeaderText=iMessage.GetTitle("FD1_inc010202g_hid","單號" );
			Grid1.Columns[2].HeaderText=iMessage.GetTitle("FD1_inc010202g_ddate","日期" );
			Grid1.Columns[3].HeaderText=iMessage.GetTitle("FD1_inc010202g_vend","厂商" );
			Grid1.Columns[4].HeaderText=iMessage.GetTitle("FD1_inc010202g_empid","簽核人" );
			Grid1.Columns[5].HeaderText=iMessage.GetTitle("FD1_inc010202g_amt","沖帳金額" );
		}

		private void btnquery()
		{
			// Filters come from the controls at call time, so paging uses whatever values the
			// boxes hold now.
			Grid1.DataSource=incdb.GetincpayhDataView(UserProfile.get_Items("compid").ToString(),begddate.iValue,endddate.iValue,begvendid.Text,endvendid.Text);
			Grid1.DataBind();
		}

		protected void Grid1_PageIndexChanged(Object source, System.Web.UI.WebControls.DataGridPageChangedEventArgs e) 
		{
			// The new page index is set before btnquery so the rebind shows that page.
			Grid1.CurrentPageIndex = e.NewPageIndex;
			btnquery();
		}

		private void deletegrid()
		{
			BaseDataProvider dbClass = DbSelector.GetDbClass();
			string sSql ="";
			foreach (System.Web.UI.WebControls.DataGridItem myItem in Grid1.Items)
			{
				if (((System.Web.UI.WebControls.CheckBox)myItem.FindControl("sel")).Checked == true)
				{
					// Cell 6 holds the document number. Each ticked row adds one delete statement
					// ending in a semicolon, so two ticked rows give two statements in one batch.
					sSql=sSql+"delete from incpayh where hid='"+myItem.Cells[6].Text.Replace("'", "''")+"' and compid='"+UserProfile.get_Items("compid").ToString().Replace("'", "''")+"';";
				}               
			}
			
			// With nothing ticked, no SQL runs, but the grid is still requeried below.
			if (sSql!="")
			{
				try{
					// All statements run as a single transaction. If it throws, a failure message
					// is shown and the grid is still refreshed.
					dbClass.RunSqlTransaction(sSql); 
				}
				catch (Exception)
				{
					btn.MsgBox("刪除失敗");
				}
			}

			btnquery();
			dbClass.Disconnect();
			dbClass.Dispose();
		}

		
		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
            switch (btn.ButtonID) 
            {
                case iButtonID.Query:
                    {
						// A new query starts at page 0 so a smaller result set is not shown at a
						// page index past its end.
						Grid1.CurrentPageIndex = 0;
                        btnquery();
                        break;
                    }

                case iButtonID.ConfirmDel: 
                {
					
					// ConfirmDel is the only toolbar button that deletes. Other buttons outside
					// these two cases do nothing here.
					deletegrid();
					break;
                } 
                default:
                    break;
            }

		}

		protected void Grid1_SearchData(object sender, System.EventArgs e)
		{
			btnquery();
		}
	}
}
