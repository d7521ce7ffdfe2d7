namespace CRM
{
    public partial class CRM010303Set
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::Belneren.Web.UI.WebControls.iPanel IPanel1;
        protected global::Belneren.Web.UI.WebControls.iTextBox mail;
        protected global::Belneren.Web.UI.WebControls.iTextBox mailuser;
        protected global::Belneren.Web.UI.WebControls.iTextBox mailpwd;
        protected global::Belneren.Web.UI.WebControls.iTextBox mailsmtp;
        protected global::Belneren.Web.UI.WebControls.iTextBox mailport;
        protected global::System.Web.UI.WebControls.Button OKBtn;
        protected global::Belneren.Web.UI.WebControls.iTextBox userid;
    }
}
