namespace CRM
{
    public partial class CRM010303New
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::Belneren.Web.UI.WebControls.iDropDownList MailType;
        protected global::Belneren.Web.UI.WebControls.iCheckBox isSave;
        protected global::Belneren.Web.UI.WebControls.iTextBox rcusertext;
        protected global::Belneren.Web.UI.WebControls.iCheckBoxList rcuserid;
        protected global::Belneren.Web.UI.WebControls.iTextBox title;
        protected global::Belneren.Web.UI.WebControls.iTextBox memo;
        protected global::System.Web.UI.HtmlControls.HtmlTable AttachTB;
        protected global::Belneren.Web.UI.WebControls.iTextBox GUIDTxt;
        protected global::Belneren.Web.UI.WebControls.iTextBox old_GUIDTxt;
        protected global::System.Web.UI.WebControls.Button SendBtn;
    }
}
