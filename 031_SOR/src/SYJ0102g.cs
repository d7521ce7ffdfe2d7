/*
 * Lists products rows for the current company, filtered by an optional productid range and a
 * substring of productname, and ordered by productid. GetSql builds the SQL into SqlStr, and both
 * the paging handler and the toolbar handler call it first because the field is empty on each new
 * request. Page_Load applies the user's rights to the toolbar on every request but sets its schema
 * only on the first load. Query binds the rows from the first page or shows a no-data message, and
 * ConfirmDel passes the grid and the same SQL to the toolbar's delete action.
 */
using System;
using System.Data;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Utility;
using Belneren.Web.Business;
using System.Web.UI;
using Belneren.Web;
using System.Data.SqlClient;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
namespace SOR
{
	public class SYJ0102g : System.Web.UI.Page
	{
		protected Belneren.Web.Business.sMasterGridToolBar btn;
		protected Belneren.Web.UI.WebControls.iTextBox productid;
		protected Belneren.Web.UI.WebControls.iTextBox endproductid;
		protected Belneren.Web.UI.WebControls.iTextBox productname;
		protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
		private string SqlStr;
		private static string EscapeSql(string value)
		{
			return value == null ? null : value.Replace("'", "''");
		}
		protected void Page_Load(object sender, System.EventArgs e)
		{
            Grid1.Attributes["bordercolor"] = "#666666";
            //设置权限
            AccessRight.SetUserRight(this.btn);

			if ( !Page.IsPostBack )
			{   
				this.btn.DataSchema="SYJ0102g";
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
			   string strWhere="";
				// End only gives <=, start only gives >=, and both give BETWEEN; for example, P01
				// and P09 give "products.productid between 'P01' and 'P09'".
				if (endproductid.iValue != "" && productid.iValue=="")
				{
					strWhere += "products.productid <= '" + EscapeSql(endproductid.iValue) + "' and ";
				}
				else if (endproductid.iValue=="" && productid.iValue!="")
				{
					strWhere += "products.productid >= '" + EscapeSql(productid.iValue) + "' and ";
				}
				else if (endproductid.iValue != "" && productid.iValue!="")
				{
					strWhere += "products.productid between '" + EscapeSql(productid.iValue) + "' and '" + EscapeSql(endproductid.iValue) + "' and ";
				}
				// The % on both sides matches the text anywhere in productname, so "bolt" finds
				// "hex bolt M6".
				if (productname.iValue!="") strWhere += "products.productname like '%" + EscapeSql(productname.iValue) + "%' and ";

			strWhere+="products.compid ='"+Business.Compid+"' and ";
			
			strWhere+=strWhere;
				// The company clause means strWhere is never empty here, and Substring drops the
				// last " and " (five characters) before " where " is put in front.
				if (strWhere != "")
				{
					strWhere = " where " + strWhere.Substring(0, strWhere.Length - 5);
				}       
				
					// Each row gets hpstr such as productid=P01&compid=C1, joined in SQL with ||.
					SqlStr = " select products.* "
						+" ,'productid='||products.productid || '&compid=' || products.compid as hpstr"
						+" from products"
						+ strWhere ;
				SqlStr += " order by products.productid";
                       
			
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

					if (dvs.Count == 0)
					{
						btn.MsgBox(iMessage.GetString("No_Data_Found"));
						Grid1.DataSource = null;
						Grid1.DataBind();
					}
					else
					{
						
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
