namespace EIS
{
    public partial class VerifyHandle
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
