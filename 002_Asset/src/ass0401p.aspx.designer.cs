namespace Asset
{
    public partial class DateRangeReportPage
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected Belneren.Web.UI.WebControls.iReportToolBar btn;
        protected Belneren.Web.UI.WebControls.iSelectDate inddate;
        protected Belneren.Web.UI.WebControls.iSelectDate endinddate;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected Belneren.Web.UI.WebControls.iReport iReport1;
    }
}
