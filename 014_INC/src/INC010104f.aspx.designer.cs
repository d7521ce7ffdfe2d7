namespace INC
{
    public partial class INC010104f
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm Form1;
        protected global::Belneren.Web.Business.sMasterFormToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iPanel Panel1;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden name;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codent;
        protected global::Belneren.Web.UI.WebControls.iDropDownList hid;
        protected global::Belneren.Web.UI.WebControls.iTextBox tablename;
        protected global::Belneren.Web.UI.WebControls.iTextBox hidname;
        protected global::Belneren.Web.UI.WebControls.iTextBox bodynoname;
        protected global::Belneren.Web.UI.WebControls.iTextBox custidname;
        protected global::Belneren.Web.UI.WebControls.iTextBox ddatename;
        protected global::Belneren.Web.UI.WebControls.iTextBox proidname;
        protected global::Belneren.Web.UI.WebControls.iTextBox unipname;
        protected global::Belneren.Web.UI.WebControls.iTextBox qtyname;
        protected global::Belneren.Web.UI.WebControls.iTextBox amtname;
        protected global::Belneren.Web.UI.WebControls.iTextBox taxvalname;
        protected global::Belneren.Web.UI.WebControls.iTextBox creditname;
        protected global::Belneren.Web.UI.WebControls.iTextBox closedname;
        protected global::Belneren.Web.UI.WebControls.iTextBox salesname;
        protected global::Belneren.Web.UI.WebControls.iTextBox screditname;
        protected global::Belneren.Web.UI.WebControls.iTextBox ncreditname;
        protected global::Belneren.Web.UI.WebControls.iTextBox ordidname;
    }
}
