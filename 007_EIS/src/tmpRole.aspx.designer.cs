namespace EIS
{
    public partial class tmpRole
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iDataGrid IDataGrid1;
        protected global::System.Web.UI.WebControls.Button AddBtn;
        protected global::System.Web.UI.WebControls.Button DelBtn;
        protected global::System.Web.UI.WebControls.Button SaveBtn;
    }
}
