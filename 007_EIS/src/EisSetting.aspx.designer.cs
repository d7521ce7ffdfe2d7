namespace EIS
{
	public partial class EisSetting
	{
		protected global::System.Web.UI.HtmlControls.HtmlForm form1;
		protected global::Belneren.Web.UI.WebControls.iCheckBox CloseFrontMenu;
		protected global::System.Web.UI.WebControls.Button SaveBtn;
	}
}
