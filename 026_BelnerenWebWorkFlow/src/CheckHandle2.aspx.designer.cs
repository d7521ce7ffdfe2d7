namespace Belneren.Web.WorkFlow
{
    public partial class CheckHandle2
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
