namespace EIS
{
    public partial class GongGao
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.Literal Memo;
    }
}
