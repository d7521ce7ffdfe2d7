namespace Belneren.Web.ExReport
{
    public partial class ReportExcel
    {
        protected global::System.Web.UI.HtmlControls.HtmlHead Head1;

        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.ScriptManager ScriptManager1;

        protected global::Belneren.Web.UI.WebControls.iToolBar btn;

        protected global::Belneren.Web.UI.WebControls.iTable InputTable;

        protected global::System.Web.UI.WebControls.TextBox NthPage;
    }
}
