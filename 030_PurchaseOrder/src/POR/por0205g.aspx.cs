/*
 * Searches reparations rows, joined to the customer short name and the product name, and shows
 * them in a paged grid. The rows are filtered by a document-number range, by customer and by the
 * current company. GetSql rebuilds the query from the filter fields into SqlStr, which grid paging
 * and the Query and ConfirmDel toolbar actions then use. SqlStr lives for one request only, so
 * every handler calls GetSql before reading it.
 */
namespace POR
{
   using System;
   using System.Data;
   using System.Web;
   using System.Web.UI;
   using System.Web.UI.WebControls;
   using System.Web.UI.HtmlControls;
   using Belneren.Web.DataAccess;
   using Belneren.Web;
   using Belneren.Web.Business;
   using Belneren.Web.Utility;
   using Belneren.Web.UI.WebControls;
   using Belneren.Web.UI.HtmlControls;

   
   public class por0205g : Page
   {
      private string SqlStr;

      protected HtmlForm form1;
      protected sMasterGridToolBar btn;
      protected iDataGrid Grid1;
      protected iHtmlInputHidden compid;
      protected iTextBox hid;
      protected iTextBox endhid;
      protected iSelectDate ddate;
      protected iDropDownInput custid;
      protected iTextBox productid;
      protected iTextBoxNumeric num;
      protected iTextBoxNumeric amt;
	  
    protected void Page_Load(object sender, System.EventArgs e)
    {
        if(!Page.IsPostBack)
        {
           Grid1.Attributes["bordercolor"] = "#666666";
            compid.iValue = Business.Compid;
            btn.DataSchema="por0205g";
            btn.IsDisplay=false;
        }
    }

	// event handlers
	protected void Grid1_PageIndexChanged(object sender, DataGridPageChangedEventArgs e)
	{
		// SqlStr is not kept across postbacks, so the query is rebuilt from the current filters
		// before the new page is bound.
		GetSql();
		Grid1.CurrentPageIndex = e.NewPageIndex;

		// populate the grid
		Grid1.BindGrid(SqlStr);
	}

	private static string SqlQuote(string value)
	{
		// Doubles single quotes so the values can sit inside SQL string literals; null becomes an
		// empty string.
		return value == null ? "" : value.Replace("'", "''");
	}

	private void GetSql()
    {
        string wh = "";
        string wh1;

        // Example: hid A with endhid empty gives reparations.hid >= 'A' and; both filled gives a
        // between range; both empty adds no number filter.
        if(endhid.iValue != "" && hid.iValue=="")
            wh += "reparations.hid <= '"+SqlQuote(endhid.iValue)+"' and ";
        else if(endhid.iValue=="" && hid.iValue!="")
            wh += "reparations.hid >= '"+SqlQuote(hid.iValue)+"' and ";
        else if(endhid.iValue!="" && hid.iValue!="")
            wh += "reparations.hid between '"+SqlQuote(hid.iValue)+"' and '"+SqlQuote(endhid.iValue)+"' and ";

        if(custid.iValue!="")
           wh += "reparations.custid='"+ SqlQuote(custid.iValue) +"' and ";
        
        
        wh1 = "";
        wh1 += "reparations.compid='"+ SqlQuote(Business.Compid) +"' and ";
        
        // Drops the trailing five characters of " and "; wh can keep its own trailing and because
        // wh1 always follows it.
        wh1 = wh1.Substring(0,wh1.Length-5);

        if(wh  != "")
        {
  		    wh = " where " + wh + wh1;
        }
        else
        {
  		    wh = " where " + wh1;
        }

        // hpstr joins compid and hid with the SQL || operator into a query-string fragment for
        // each row.
        SqlStr = " select reparations.*  ,cust.shortname as cust_shortname,products.productname as products_productname,'compid='||reparations.compid||'&hid='||reparations.hid as hpstr  from reparations left join cust on cust.custid=reparations.custid and cust.compid=reparations.compid  left join products on products.productid=reparations.productid and products.compid=reparations.compid " + wh;
     
        
    }

	
    protected void btn_ToolBarClick(object sender, System.EventArgs e)
	{
       GetSql();

      switch (btn.ButtonID)
	  {
         case iButtonID.Query :
		    BaseDataProvider dp = DbSelector.GetDbClass();
		    DataView dv = dp.GetDataView(SqlStr); 

					
		    // An empty result also clears the grid, not only shows the message.
		    if (dv.Count == 0)
		    {
		       btn.MsgBox(iMessage.GetString("No_Data_Found"));
		       Grid1.DataSource = null;
		       Grid1.DataBind();
		    }	
		    else
		    {
		       Grid1.DataSource = dv;
		       Grid1.DataBind();
		    }
							
		    dp.Disconnect();
	   break;

	     case iButtonID.ConfirmDel :
		   btn.DeleteAction(Grid1, SqlStr);
	   break;
      }
	}

    }
}
