/*
 * Hosts a single-record account form whose loading and saving the toolbar performs over the
 * controls in Panel1. Page_Load ties the toolbar to Panel1 on every request. On the first request
 * it applies the schema and user rights, sets the company from Business.Compid, and fills the
 * codeact, codeaci, department and codeacz dropdowns from lookup queries. Unless the query string
 * carries npg=newload, it then asks the toolbar to query the record. Every toolbar click is passed
 * straight to BtnClick.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using Belneren.Web;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.UI;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace ACT
{
    public partial class ACT010102f : System.Web.UI.Page
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm Form1;
        protected global::Belneren.Web.Business.sMasterFormToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iPanel Panel1;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden codeacp;
        protected global::Belneren.Web.UI.WebControls.iTextBox compid;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codeact;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codeaci;
        protected global::Belneren.Web.UI.WebControls.iDropDownList deptid;
        protected global::Belneren.Web.UI.WebControls.iCheckBox actno31;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codeacz;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno01;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno03;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno04;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno06;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno07;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno08;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno15;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno16;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno21;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno25;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno26;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno27;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno29;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno30;
        protected global::Belneren.Web.UI.WebControls.iTextBox actno02;
        protected global::Belneren.Web.UI.WebControls.iTextBoxDate closeddate;

        protected void Page_Load(object sender, EventArgs e)
        {
            // DataContainer and IsDisplay are assigned outside the first-load branch, so they also
            // hold on postbacks, when toolbar clicks are handled.
            this.btn.DataContainer = Panel1;
            this.btn.IsDisplay = false;

            if (!this.Page.IsPostBack)
            {
                this.btn.DataSchema = "ACT010102f";
                AccessRight.SetUserRight(this.btn);

                // The company must be set before the department query below, because that query
                // filters on compid.iValue.
                compid.iValue = Business.Compid;

                string CodeActSql = "select othername,code from apcodeb where otherid='acs'";
                codeact.DataBind(CodeActSql, true);
                string CodeAciSql = "select othername,code from apcodeb where otherid='aci'";
                codeaci.DataBind(CodeAciSql, true);
                string DeptSql = "select name,deptid from dept where compid='" + compid.iValue + "'";
                // Department items use the four-argument overload, which binds values as strings
                // with an empty final argument; the other lists use the two-argument form.
                deptid.DataBind(DeptSql, true,iItemType.ItemIsString,"");

                string CodeAczSql = "select othername,code from apcodeb where otherid='acz'";
                codeacz.DataBind(CodeAczSql, true);

                // npg=newload skips QueryAction and leaves the form unloaded; any other value, or
                // no npg at all, triggers the query.
                if (Request.QueryString["npg"] != "newload")
                {
                    this.btn.QueryAction();
                }
            }
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // The page adds no logic of its own for any button; every click is handled by the
            // toolbar.
            this.btn.BtnClick();
        }
    }
}
