namespace Asset
{
    public partial class ClassCascadePage
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.ScriptManager ScriptManager1;
        protected Belneren.Web.UI.WebControls.iReportToolBar btn;
        protected Belneren.Web.UI.WebControls.iDropDownInput inclasshid;
        protected System.Web.UI.UpdatePanel up1;
        protected Belneren.Web.UI.WebControls.iDropDownInput inclassmid;
        protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected Belneren.Web.UI.WebControls.iDropDownInput inclassbid;
        protected Belneren.Web.UI.WebControls.iDropDownList indeptid;
        protected Belneren.Web.UI.WebControls.iDropDownList incodeasc;
        protected Belneren.Web.UI.WebControls.iTextBox begmeansid;
        protected Belneren.Web.UI.WebControls.iTextBox endmeansid;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected Belneren.Web.UI.WebControls.iReport iReport1;
    }
}
