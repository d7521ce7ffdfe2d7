namespace EIS
{
    public partial class MainMenu
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::System.Web.UI.UpdatePanel UpdatePanel3;
        protected global::System.Web.UI.UpdatePanel UpdatePanel2;
        protected global::System.Web.UI.UpdatePanel UpdatePanel1;
        protected global::System.Web.UI.WebControls.Repeater RepeaterHid;
        protected global::System.Web.UI.WebControls.Table tbmainmenu;
        protected global::Belneren.Web.UI.WebControls.iDropDownList dsRole;
        protected global::System.Web.UI.WebControls.Button RefreshHidBtn;
        protected global::System.Web.UI.WebControls.Button RefreshAlertBtn;
    }
}
