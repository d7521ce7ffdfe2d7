namespace ASS
{
    public partial class ass0311
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iReportToolBar btn;
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::Belneren.Web.UI.WebControls.iDropDownList classhid;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::Belneren.Web.UI.WebControls.iDropDownList classmid;
        protected global::System.Web.UI.UpdatePanel UpdatePanel2;
        protected global::Belneren.Web.UI.WebControls.iDropDownList classbid;
        protected global::Belneren.Web.UI.WebControls.iDropDownList deptid;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codeasc;
        protected global::Belneren.Web.UI.WebControls.iTextBox meansid;
        protected global::Belneren.Web.UI.WebControls.iTextBox endmeansid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.WebControls.iReport iReport1;
    }
}
