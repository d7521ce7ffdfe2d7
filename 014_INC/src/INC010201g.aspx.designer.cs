namespace INC
{
    public partial class INC010201g
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iMasterGridToolBar btn;
        protected global::System.Web.UI.WebControls.Label FQ_INC010201g_ddate;
        protected global::Belneren.Web.UI.WebControls.iSelectDate begddate;
        protected global::Belneren.Web.UI.WebControls.iSelectDate endddate;
        protected global::System.Web.UI.WebControls.Label FQ_INC010201g_cust;
        protected global::Belneren.Web.UI.WebControls.iTextBox begcustid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endcustid;
        protected global::System.Web.UI.WebControls.Label FQ_INC010201g_empid;
        protected global::Belneren.Web.UI.WebControls.iDropDownInput empid;
        protected global::Belneren.Web.UI.WebControls.iDataGrid Grid1;
    }
}
