namespace INC
{
    public partial class INC010304
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iReportToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iTextBoxMonth yymm;
        protected global::Belneren.Web.UI.WebControls.iTextBox empid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endempid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.WebControls.iReport iReport1;
    }
}
