namespace CRM
{
    public partial class CRM010303Con
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::System.Web.UI.WebControls.Table MainTable;
    }
}
