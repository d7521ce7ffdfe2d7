/*
 * Sets up a master-form page whose toolbar edits the fields inside Panel1. On first load it
 * applies the user's rights, fills the hidden company field and the cdit drop-down from apcodeb,
 * and runs the toolbar's query unless the query string says npg=newload. Toolbar clicks go
 * straight back to the toolbar.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using Belneren.Web;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Utility;
using Belneren.Web.Business;

namespace ACT
{
    public partial class ACT010101f : System.Web.UI.Page
    {

        protected void Page_Load(object sender, System.EventArgs e)
        {
            // Runs on every request, postbacks included, so the toolbar always knows which panel
            // holds its fields.
            btn.DataContainer = this.Panel1;

            btn.IsDisplay = false;

            if (!Page.IsPostBack)
            {

                btn.DataSchema = "ACT010101f";
                //设置权限
                AccessRight.SetUserRight(btn);
                compid.iValue = Business.Compid;

                string sql = "select othername,code from apcodeb where otherid='cdit'";
                // The SQL returns othername before code, which fixes the column order the
                // drop-down binds from.
                this.cdit.DataBind(sql, false, iItemType.ItemIsString, "0");

                if (Request.QueryString["npg"] != "newload")
                {
                    btn.QueryAction();
                }
            }
        }

        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            btn.BtnClick();
        }
    }
}
