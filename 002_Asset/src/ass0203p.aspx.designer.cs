namespace Asset
{
    public partial class BatchProcessPage
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.ScriptManager ScriptManager1;
        protected Belneren.Web.Business.sBatchToolBar btn;
        protected Belneren.Web.UI.WebControls.iTextBoxMonth YearMonth;
        protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
        protected Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;
        protected Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;
    }
}
