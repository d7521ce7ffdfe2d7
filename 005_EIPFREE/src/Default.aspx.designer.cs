namespace EIPFREE
{
    public partial class MainMenu
    {
        protected global::System.Web.UI.HtmlControls.HtmlHead Head1;

        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.ScriptManager ScriptManager1;

        protected global::System.Web.UI.UpdatePanel UpdatePanel1;

        protected global::System.Web.UI.WebControls.DataList ProgramsDL;

        protected global::System.Web.UI.UpdatePanel UpdatePanel2;

        protected global::System.Web.UI.WebControls.Repeater TopRepeater;

        protected global::System.Web.UI.WebControls.DataList MenuDL;

        protected global::System.Web.UI.UpdatePanel UpdatePanel3;

        protected global::System.Web.UI.WebControls.Repeater RepeaterContectMenu;

        protected global::System.Web.UI.WebControls.Button RefreshBtn;

        protected global::System.Web.UI.WebControls.Button RefreshSubMenu;

        protected global::System.Web.UI.WebControls.TextBox TopClass;
    }
}
