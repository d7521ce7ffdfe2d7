/*
 * Edits one settings record whose fields sit in Panel1, through a form toolbar that does the
 * loading and saving. On first load it names the schema, applies the user's rights and, unless npg
 * is "newload", runs the toolbar's query. When Save is pressed in Add mode, it counts incrpth rows
 * with the same hid and compid and stops with a message if any exist. Every other click goes
 * straight to btn.BtnClick.
 */
using System;
using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
namespace INC
{
	public class INC010106f : System.Web.UI.Page
	{
		#region MyRegion
		protected System.Web.UI.HtmlControls.HtmlForm Form1;
		protected Belneren.Web.Business.sMasterFormToolBar btn;
		protected Belneren.Web.UI.WebControls.iPanel Panel1;
		protected Belneren.Web.UI.WebControls.iTextBox compid;
		protected Belneren.Web.UI.WebControls.iTextBox hid;
		protected Belneren.Web.UI.WebControls.iTextBox pagesize;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric rownum;
		protected Belneren.Web.UI.WebControls.iTextBox prfont;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric bodysize;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric headbr;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric headbrsize;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric predetailbr;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric predetailbrsize;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric tailbr;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric tailbrsize;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric pagejumpbr;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric pagejumpbrsize;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric bodypostbr;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric bodypostbrsize;
		protected Belneren.Web.UI.WebControls.iTextBox memo1;
		protected Belneren.Web.UI.WebControls.iTextBox memo2;
		protected Belneren.Web.UI.WebControls.iTextBox memo3;
		protected Belneren.Web.UI.WebControls.iTextBox memo4;
		protected Belneren.Web.UI.WebControls.iTextBox memo5;
		protected Belneren.Web.UI.WebControls.iTextBox memo6;
		protected Belneren.Web.UI.WebControls.iTextBox memo7;
		#endregion

		protected void Page_Load(object sender, System.EventArgs e)
		{
			
			// These two settings run on every request, postbacks included, so the toolbar keeps
			// Panel1 as its container for later clicks.
			btn.DataContainer = Panel1 ;
			btn.IsDisplay = false;
			if (!Page.IsPostBack	)	
			{
				btn.DataSchema 		=	"INC010106f";
				AccessRight.SetUserRight(btn);          
				// A query string of npg=newload skips the initial query, so no record is loaded
				// into the panel.
				if(Request.QueryString["npg"] != "newload")
            	{
				   btn.QueryAction();
            	}
				
				
			} 
		}

		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			BaseDataProvider dbClass = DbSelector.GetDbClass();
			string sSql;
			// The duplicate check applies only to Save in Add mode, so saving in any other mode
			// never runs it.
			if (btn.PgMode == PageMode.Add && btn.ButtonID == iButtonID.Save)
			{
				sSql = "select count(*) from incrpth";
				// Single quotes are doubled so each typed value stays inside its SQL string
				// literal.
				sSql = sSql + " where hid='" + hid.iValue.Replace("'", "''") + "'";
				sSql = sSql + " and compid='" + compid.iValue.Replace("'", "''") + "'";
				// A count of 1 or more shows the message and returns before BtnClick, so nothing
				// is saved. A count of 0 falls through to the normal save.
				if (Convert.ToInt16(dbClass.ExecuteScalar(sSql)) > 0)
				{
					this.btn.MsgBox("紀錄已經存在", PageMode.NoSet);
					return;
				}
			}
			btn.BtnClick();
		}
	}
}
