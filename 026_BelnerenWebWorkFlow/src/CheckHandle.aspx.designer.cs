namespace Belneren.Web.WorkFlow
{
    public partial class CheckHandle
    {
        protected global::System.Web.UI.HtmlControls.HtmlHead Head1;
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
