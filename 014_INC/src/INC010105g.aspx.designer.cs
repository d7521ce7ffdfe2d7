namespace INC
{
    public partial class INC010105g
    {
        protected global::Belneren.Web.Business.sMasterGridToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iTextBox hid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endhid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden type;
        protected global::Belneren.Web.UI.WebControls.iDataGrid Grid1;
    }
}
