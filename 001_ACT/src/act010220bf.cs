/*
 * Edits one detail record, with fields for company, course, department and month, which the detail
 * toolbar loads and saves over Panel1. Every request wires the toolbar to Panel1 and the body form
 * bftable, and sets head refresh on. First load sets the schema and the company, then queries the
 * record unless npg=newload. All clicks go to the toolbar's btnclick.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.UI;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace ACT
{
    public partial class act010220bf : System.Web.UI.Page
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm Form1;
        protected global::Belneren.Web.Business.sDetailFormToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iPanel Panel1;
        protected global::Belneren.Web.UI.WebControls.iTextBox compid;
        protected global::Belneren.Web.UI.WebControls.iTextBox courseid;
        protected global::Belneren.Web.UI.WebControls.iTextBox deptid;
        protected global::Belneren.Web.UI.WebControls.iTextBox yymm;

        protected void Page_Load(object sender, EventArgs e)
        {
            // These settings sit outside the first-load branch, so they also hold on postbacks,
            // when clicks are handled.
            this.btn.DataContainer = Panel1;
            this.btn.IsDisplay = false;
            this.btn.BodyFormID = "bftable";
            this.btn.RefreshHead = true;
            if (!this.Page.IsPostBack)
            {
                this.btn.DataSchema = "act010220bf";
                // The company comes from Business.Compid before the query runs.
                compid.iValue = Business.Compid;

                if (Request.QueryString["npg"] != "newload")
                {
                    this.btn.QueryAction();
                }
            }
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // The page adds no per-button logic of its own.
            this.btn.btnclick();
        }
    }
}
