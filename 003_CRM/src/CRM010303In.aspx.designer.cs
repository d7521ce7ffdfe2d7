namespace CRM
{
    public partial class CRM010303IN
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iDataGrid iDataGrid1;
        protected global::System.Web.UI.WebControls.Button DelBtn;
        protected global::System.Web.UI.WebControls.Button RefreshBtn;
    }
}
