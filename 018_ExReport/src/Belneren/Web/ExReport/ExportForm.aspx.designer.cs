namespace Belneren.Web.ExReport
{
    public partial class ExportForm
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
