namespace EIS
{
    public partial class EisUploadFile
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm Upload_Form;
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::System.Web.UI.WebControls.Literal Literal1;
        protected global::System.Web.UI.HtmlControls.HtmlInputFile m_file;
        protected global::System.Web.UI.WebControls.Button UpBtn;
    }
}
