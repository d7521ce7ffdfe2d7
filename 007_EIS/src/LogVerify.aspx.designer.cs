namespace EIS
{
    public partial class LogVerify
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
