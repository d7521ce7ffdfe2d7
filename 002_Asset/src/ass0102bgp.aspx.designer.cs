namespace Asset
{
    public partial class MeansDetailGridPage
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected Belneren.Web.Business.sDetailGridToolBar btn;
        protected Belneren.Web.UI.WebControls.iDataGrid Grid1;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden meansid;
        protected Belneren.Web.UI.WebControls.iTextBox bodyno;
        protected Belneren.Web.UI.WebControls.iDropDownList deptid;
        protected Belneren.Web.UI.WebControls.iDropDownInput codeasw;
        protected Belneren.Web.UI.WebControls.iDropDownInput codeasc;
        protected Belneren.Web.UI.WebControls.iDropDownInput userid;
    }
}
