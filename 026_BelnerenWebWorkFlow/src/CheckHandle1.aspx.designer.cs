namespace Belneren.Web.WorkFlow
{
    public partial class CheckHandle1
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
