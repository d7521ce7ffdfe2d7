namespace SOR
{
    public partial class SYJ0102f
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected Belneren.Web.Business.sMasterFormToolBar btn;
        protected System.Web.UI.ScriptManager ScriptManager1;
        protected Belneren.Web.UI.WebControls.iPanel Panel1;
        protected Belneren.Web.UI.WebControls.iTextBox productid;
        protected Belneren.Web.UI.WebControls.iTextBox productname;
        protected Belneren.Web.UI.WebControls.iTextBox band;
        protected Belneren.Web.UI.WebControls.iDropDownInput codequo;
        protected System.Web.UI.WebControls.Image img;
        protected System.Web.UI.HtmlControls.HtmlTable nopic;
        protected Belneren.Web.UI.WebControls.iTextBox descriptionpublic;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden catset;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden imgsrc;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden newload;
        protected Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric qty;
        protected Belneren.Web.UI.WebControls.iTextBox matname;
        protected Belneren.Web.UI.WebControls.iTextBox g_productid;
        protected Belneren.Web.UI.WebControls.iDropDownInput matid;
        protected Belneren.Web.UI.WebControls.iDropDownList codeas;
        protected Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;
        protected System.Web.UI.WebControls.TextBox execStr;
        protected System.Web.UI.WebControls.Button btnDelAs;
        protected System.Web.UI.WebControls.Button btnStoreCat;
        protected System.Web.UI.WebControls.Button btnTotCat;
        protected System.Web.UI.WebControls.Button btnAsQuery;
        protected System.Web.UI.HtmlControls.HtmlTable buttontable;
        protected System.Web.UI.HtmlControls.HtmlTableRow tabpagebar;
        protected System.Web.UI.HtmlControls.HtmlTableCell asGridTD;
        protected System.Web.UI.UpdatePanel UpdatePanel3;
        protected Belneren.Web.UI.WebControls.iEditGridView asGridView;
    }
}
