/*
 * Binds a detail-form toolbar to Panel1. On first load it fills codeasi from apcodeb rows where
 * otherid is 'ASI', presets default values, and loads data unless the page was opened with
 * npg=newload. Clicks set RefreshHead and pass on to the toolbar's btnclick.
 */
using System;
using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Business;

namespace Asset
{
    public partial class FixedAssetDetailPage : System.Web.UI.Page 
    {
        protected void Page_Load(object sender, System.EventArgs e)
        {
            // 在此处放置用户代码以初始化页面
            this.btn.DataContainer = this.Panel1;
            this.btn.IsDisplay = false;

            // The company id is set on every request, not only on first load.
            this.compid.iValue = Business.Compid;
            this.btn.BodyFormID = "pagebf";
            if (!this.Page.IsPostBack)
            {
                this.btn.DataSchema = "ass0104bf";
                string otherSql = "select othername,code from apcodeb where otherid = 'ASI'";
                this.codeasi.DataBind(otherSql, true, iItemType.ItemIsString, "0");
                // The default values are set after DataBind, so codeasi starts at "01" and
                // mntfixhid at "NEW".
                this.codeasi.iValue = "01";

                this.cumulatedis.iValue = "0";
                this.mntfixhid.iValue = "NEW";                

                // If npg is absent, QueryString returns null, which differs from "newload", so the
                // query still runs.
                if (Request.QueryString["npg"] != "newload")
                {
                    this.btn.QueryAction();
                }
            }
        }

        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            this.btn.RefreshHead = true;
            this.btn.btnclick();
        }
    }
}
