namespace EIS
{
    public partial class About
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
    }
}
