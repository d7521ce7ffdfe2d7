namespace INC
{
    public partial class INC010105f
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm Form1;
        protected global::Belneren.Web.Business.sMasterFormToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iPanel Panel1;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden type;
        protected global::Belneren.Web.UI.WebControls.iTextBox hid;
        protected global::Belneren.Web.UI.WebControls.iTextBox name;
        protected global::Belneren.Web.UI.WebControls.iRadioButtonList codeias;
        protected global::Belneren.Web.UI.WebControls.iDropDownInput courseid;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codeity;
        protected global::Belneren.Web.UI.WebControls.iRadioButtonList cdit;
    }
}
