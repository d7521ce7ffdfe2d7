namespace EIS
{
    public partial class EisSetingHandle
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iLabel iUserName;
    }
}
