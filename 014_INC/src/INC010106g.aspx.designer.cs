namespace INC
{
    public partial class INC010106g
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.Business.sMasterGridToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iDataGrid Grid1;
        protected global::Belneren.Web.UI.WebControls.iTextBox compid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endcompid;
        protected global::Belneren.Web.UI.WebControls.iTextBox hid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endhid;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric rownum;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric headbr;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric headbrsize;
    }
}
