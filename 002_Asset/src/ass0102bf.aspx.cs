using System;
using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;

namespace Asset
{
    /// <summary>
    /// One custody line of an asset (assmeansb), the line form of ass0102bg: opened blank with the asset's
    /// compid and meansid (npg=newload), or by compid, meansid and bodyno from the lines' link.
    /// </summary>
    public class ass0102bf : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected sDetailFormToolBar btn;
        protected iPanel Panel1;
        protected iHtmlInputHidden compid;
        protected iHtmlInputHidden meansid;
        protected iTextBox bodyno;
        protected iDropDownList deptid;
        protected iDropDownList codeasw;
        protected iDropDownList codeasc;
        protected iDropDownList userid;

        protected void Page_Load(object sender, EventArgs e)
        {
            btn.DataContainer = Panel1;
            btn.IsDisplay = false;
            compid.iValue = Business.Compid;
            btn.BodyFormID = "pagebf";
            if (!IsPostBack)
            {
                btn.DataSchema = "ass0102bf";
                deptid.DataBind("select name,deptid from dept", true);
                codeasw.DataBind("select othername,code from apcodeb where otherid = 'ASW'", true);
                codeasc.DataBind("select othername,code from apcodeb where otherid = 'ASC'", true);
                userid.DataBind("select uname,userid from apuser", true);
                btn.QueryAction();
            }
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            btn.RefreshHead = true;
            btn.btnclick();
        }
    }
}
