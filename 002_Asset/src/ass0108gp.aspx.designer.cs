namespace Asset
{
    public partial class ClassTreeGridPage
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.ScriptManager ScriptManager1;
        protected Belneren.Web.Business.sMasterGridToolBar btn;
        protected Belneren.Web.UI.WebControls.iTextBox classhid;
        protected Belneren.Web.UI.WebControls.iTextBox endclasshid;
    }
}
