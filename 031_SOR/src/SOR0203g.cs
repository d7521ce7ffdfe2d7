/*
 * Lists porexporth rows with the customer's short name. The rows can be filtered by an optional
 * ddate range, customer and user, and are always limited to the current company. GetSql turns the
 * filter controls into SQL text in SqlStr. The paging handler and the toolbar handler each call
 * GetSql first, because SqlStr is a plain field and is empty again on every new request. Query
 * binds the result to Grid1 from the first page or shows a no-data message, and ConfirmDel hands
 * the grid and the same SQL to the toolbar's delete action. Page_Load copies the company id into a
 * hidden field on every request, and GetSql reads it back from that field.
 */
using System;
using System.Data;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;
using System.Web.UI;
using Belneren.Web;
using System.Data.SqlClient;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
namespace SOR
{
	public class SOR0203g : System.Web.UI.Page
	{
		protected Belneren.Web.Business.sMasterGridToolBar btn;
		protected Belneren.Web.UI.WebControls.iSelectDate ddate;
		protected Belneren.Web.UI.WebControls.iSelectDate endddate;
		protected Belneren.Web.UI.WebControls.iDropDownInput custid;
		protected Belneren.Web.UI.WebControls.iDropDownInput userid;
		protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
		private string SqlStr;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		/// <summary>
		/// Doubles each single quote so the value can sit inside a quoted SQL literal; null is
		/// returned as null.
		/// </summary>
		private static string EscapeSql(string value)
		{
			return value == null ? null : value.Replace("'", "''");
		}
		protected void Page_Load(object sender, System.EventArgs e)
		{
			Grid1.Attributes["bordercolor"]="#666666";
			compid.iValue=Business.Compid;
			if ( !Page.IsPostBack )
			{   
				this.btn.DataSchema="SOR0203g";
				this.btn.IsDisplay = false;

			}//if ( !Page.IsPostBack )
		}
		protected void Grid1_PageIndexChanged(object sender, System.Web.UI.WebControls.DataGridPageChangedEventArgs e)
		{
			GetSql();
			Grid1.CurrentPageIndex = e.NewPageIndex;
			Grid1.BindGrid(SqlStr);     
		}
		private void GetSql()
		{   
				string pWhere = ""; string pWhereH = "";
				// End only gives <=, start only gives >=, and both give BETWEEN; with neither, no
				// date clause is added. Every clause ends in " and " so the next one can follow
				// it.
				if (endddate.iValue != "" && ddate.iValue=="")
				{
					pWhereH += "porexporth.ddate <= '" + EscapeSql(endddate.iValue) + "' and ";
				}
				else if (endddate.iValue=="" && ddate.iValue!="")
				{
					pWhereH += "porexporth.ddate >= '" + EscapeSql(ddate.iValue) + "' and ";
				}
				else if (endddate.iValue != "" && ddate.iValue!="")
				{
					pWhereH += "porexporth.ddate between '" + EscapeSql(ddate.iValue) + "' and '" + EscapeSql(endddate.iValue) + "' and ";
				}
				if (custid.iValue!="") pWhereH += "porexporth.custid='" + EscapeSql(custid.iValue) + "' and ";
				if (userid.iValue!="") pWhereH += "porexporth.userid='" + EscapeSql(userid.iValue) + "' and ";
				
			string pWhereComp="";
			pWhereComp+="porexporth.compid='"+EscapeSql(compid.iValue)+"' and ";
			// Cuts the trailing five characters " and ", so "porexporth.compid='C1' and " becomes
			// "porexporth.compid='C1'" and can close the WHERE text after the other clauses.
			pWhereComp=pWhereComp.Substring(0, pWhereComp.Length-5);
								
			if (pWhereH != "")
			{
					pWhereH = " where " + pWhereH + pWhereComp;
			}
			else
			{
					pWhereH = " where " + pWhereComp;     
			}
			
				
				// hpstr is built with the SQL || concatenation and gives each row a fragment such
				// as compid=C1&hid=7.
				SqlStr = " select porexporth.* "
						+" ,cust.shortname as cust_shortname"
						+",'compid='||porexporth.compid||'&hid='||porexporth.hid as hpstr"
						+" from porexporth"
						+" left join cust on cust.custid = porexporth.custid "
						+ pWhereH ;
			
			
			}
		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
            GetSql();
			switch (btn.ButtonID)
			{
				case iButtonID.Query:
				// 查询
					BaseDataProvider cp=DbSelector.GetDbClass();
					DataView dvs = cp.GetDataView(SqlStr);

					// Binding null on an empty result clears rows left from an earlier query.
					if (dvs.Count == 0)
					{
						btn.MsgBox(iMessage.GetString("No_Data_Found"));
						Grid1.DataSource = null;
						Grid1.DataBind();
					}
					else
					{
						
						// Resets to the first page because the new result may have fewer pages
						// than the old index.
						this.Grid1.CurrentPageIndex=0;
						this.Grid1.DataSource = dvs;
                        this.Grid1.DataBind();
					}
					cp.Disconnect();
					break;

				case iButtonID.ConfirmDel:
					btn.DeleteAction(this.Grid1, SqlStr);
					break;
			}
		}
	}
}
