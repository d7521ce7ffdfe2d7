namespace EIS
{
    public partial class VerifySend
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.RadioButtonList sendRBL;

        protected global::System.Web.UI.WebControls.Button BtnSend;
    }
}
