namespace EIS
{
    public partial class VerifyDpwd
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::System.Web.UI.WebControls.Literal LB_INPUT;
        protected global::System.Web.UI.WebControls.TextBox dpwd;
        protected global::System.Web.UI.WebControls.Button btnVerify;
        protected global::System.Web.UI.WebControls.Literal LBmyTimer;
        protected global::System.Web.UI.WebControls.Literal LBS;
    }
}
