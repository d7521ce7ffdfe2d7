namespace EIS
{
	public partial class Login
	{
		protected global::System.Web.UI.HtmlControls.HtmlForm Form1;
		protected global::System.Web.UI.ScriptManager ScriptManager1;
		protected global::Belneren.Web.UI.WebControls.iDropDownList LanguageType;
	}
}
