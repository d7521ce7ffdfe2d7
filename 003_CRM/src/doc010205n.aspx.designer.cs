namespace CRM
{
    public partial class doc010205n
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
