namespace Asset
{
    public partial class MeansMasterFormPage
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected Belneren.Web.Business.sMasterFormToolBar btn;
        protected Belneren.Web.UI.WebControls.iPanel Panel1;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected Belneren.Web.UI.WebControls.iTextBox meansid;
        protected Belneren.Web.UI.WebControls.iTextBox meansname;
        protected Belneren.Web.UI.WebControls.iDropDownList deptid;
        protected Belneren.Web.UI.WebControls.iTextBox spec;
        protected Belneren.Web.UI.WebControls.iDropDownList codeuni;
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric qty;
        protected Belneren.Web.UI.WebControls.iDropDownList codeasv;
        protected Belneren.Web.UI.WebControls.iDropDownList codeasc;
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric purchaseamt;
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric improveval;
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric cumulatedis;
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric netvalue;
    }
}
