/*
 * Lists actprocessh rows of the current company whose isprotr flag is '1', limited to a hid range
 * and a ddate range, in an editable grid ordered by hid and then ddate. Only the Query button is
 * handled; the first load sets both dates to today.
 */
using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Belneren.Web;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace ACT
{
	/// <summary>
	///		ACT010214 query page
	/// </summary>
	public class ACT010214 : System.Web.UI.Page
	{
		protected HtmlForm Form1;
		protected ScriptManager ScriptManager1;
		protected sBatchToolBar btn;
		protected iTextBox beghid;
		protected iTextBox endhid;
		protected iSelectDate begddate;
		protected iSelectDate endddate;
		protected iEditGridView Grid1;
		protected iPanel iEditGridView_HiddenPanel;
		protected iPanel iEditGridView_ParentRequest;

		protected void Page_Load(object sender, EventArgs e)
		{
			Grid1.Attributes["bordercolor"] = "#666666";
			if (!Page.IsPostBack)
			{
				btn.DataSchema = "ACT010214";    
				begddate.iValue = iDateFunctions.Today();
				endddate.iValue = iDateFunctions.Today();
			}
		}

		private static string Quote(string value)
		{
			return value == null ? "" : value.Replace("'", "''");
		}

		protected void btn_ToolBarClick(object sender, EventArgs e)
		{
			string sqlstr, setehid, setenddate;
			BaseDataProvider DB;
			DataView Dv;
			switch (btn.ButtonID)
			{
				case iButtonID.Query:
					sqlstr = "";
					sqlstr = "select h.compid,h.hid,h.ddate,h.hid,h.crval,h.deval from actprocessh h";
					sqlstr = sqlstr + " where h.compid = '" + Business.Compid + "'";
					setehid = endhid.iValue;
					// A blank end id is replaced by a run of Z's, and a blank end date by
					// 9999/12/31, so both between ranges keep an upper end while a blank start
					// value stays ''.
					if (setehid == "")
					{
						setehid = "ZZZZZZZZZZZZZ";
					}
					sqlstr = sqlstr + " and h.hid between '" + Quote(beghid.iValue) + "' and '" + Quote(setehid) + "'";

					setenddate = endddate.iValue;
					if (setenddate == "")
					{
						setenddate = "9999/12/31";
					}
					sqlstr = sqlstr + " and h.ddate between '" + Quote(begddate.iValue) + "' and '" + Quote(setenddate) + "'";
					sqlstr += " and h.isprotr='1'";

					sqlstr += " order by h.hid,h.ddate";
					DB = DbSelector.GetDbClass();
					Dv = DB.GetDataView(sqlstr);
					// An empty result shows the no-data message and binds null, so the grid no
					// longer shows rows from an earlier query.
					if (Dv.Count == 0)
					{
						btn.MsgBox(iMessage.GetString("No_Data_Found"));
						Grid1.DataSource = null;
						Grid1.DataBind();
					}
					else
					{
						Grid1.DataSource = Dv;
						Grid1.DataBind();
					}
					DB.Disconnect();
					break;
			}
		}
	}
}
