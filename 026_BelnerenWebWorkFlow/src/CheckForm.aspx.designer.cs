namespace Belneren.Web.WorkFlow
{
    public partial class CheckForm
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codek;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codekc;
        protected global::Belneren.Web.UI.WebControls.iTextBox bodyno;
        protected global::System.Web.UI.WebControls.Button SaveBtn;
        protected global::Belneren.Web.UI.WebControls.iTextBox memo;
        protected global::Belneren.Web.UI.WebControls.iGridView IGridView1;
    }
}
