/*
 * Sets up a data-entry form bound to the por0205f schema. On first load it fills in the company,
 * today's date, a generated document number with prefix PA and the current user. It then runs the
 * toolbar's query unless the npg query value is newload. On save in add mode, the number is
 * generated again from the current date before the toolbar handles the click.
 */
namespace POR
{
   using System;
   using System.Web;
   using System.Web.UI;
   using System.Web.UI.WebControls;
   using System.Web.UI.HtmlControls;
   using Belneren.Web.Business;
   using Belneren.Web;
   using Belneren.Web.Utility;
   using Belneren.Web.UI.WebControls;
   using Belneren.Web.UI.HtmlControls;

   
   public class por0205f : Page
   {
      protected HtmlForm form1;
      protected sMasterFormToolBar btn;
      protected iPanel Panel1;
      protected iHtmlInputHidden compid;
      protected iSelectDate ddate;
      protected iTextBox hid;
      protected iDropDownInput empid;
      protected iDropDownInput custid;
      protected iDropDownInput productid;
      protected iTextBoxNumeric num;
      protected iTextBoxNumeric amt;
      protected iTextBox reason;

    protected void Page_Load(object sender, System.EventArgs e)
    {
        btn.DataContainer=Panel1;
        btn.IsDisplay=false;

        // Defaults are applied only on first load, so postbacks keep what the user entered.
        if (!Page.IsPostBack)
        {
            btn.DataSchema="por0205f";
            compid.iValue = Business.Compid;
            ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.TW_Region);

            iAutoID ia = new iAutoID();
            ia.Hid="PA";
            ia.Pgid=btn.ProgramID;
            ia.inDate=ddate.iValue;
            hid.iValue=iAutoID.GetAutoID(ia).AutoID;

            empid.DataSchema="por0205f";
            empid.FieldID="empid";
            // Session must hold userid, or ToString throws.
            empid.iValue = Session["userid"].ToString();

            custid.DataSchema="por0205f";
            custid.FieldID="custid";

            productid.DataSchema="por0205f";
            productid.FieldID="productid";


            if (Request.QueryString["npg"]!="newload")
            {
               btn.QueryAction();
            }
        }
    }

	
    protected void btn_ToolBarClick(object sender, System.EventArgs e)
	{
       // Generating the number again here uses the date as it stands at save time, which may
       // differ from the date used on load.
       if (btn.PgMode==PageMode.Add && btn.ButtonID==iButtonID.Save )
       {
          iAutoID ia = new iAutoID();
          ia.Hid="PA";
          ia.Pgid=btn.ProgramID;
          ia.inDate=ddate.iValue;
          hid.iValue=iAutoID.GetAutoID(ia).AutoID;
	      iAutoID.UpddateHid(ia);
       }
        
       btn.BtnClick();
	}

    }
}
