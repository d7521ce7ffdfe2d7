namespace EIS
{
    public partial class UserInfo
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::Belneren.Web.UI.WebControls.iLabel Userid;

        protected global::Belneren.Web.UI.WebControls.iLabel UserName;

        protected global::Belneren.Web.UI.WebControls.iLabel UserRole;
    }
}
