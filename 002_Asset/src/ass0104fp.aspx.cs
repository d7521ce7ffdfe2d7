/*
 * Edits one asset head record in a form panel and loads its improvement lines beneath it. On first
 * load it sets the company, applies user rights and fills the department list for that company
 * plus three code-table lists. Then, unless npg=newload, it runs the toolbar query and passes
 * compid and meansid to the body as keys. Every later toolbar click is handed to the toolbar's own
 * BtnClick.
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
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;

namespace Asset
{
    public partial class MeansMasterFormPage : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            btn.DataContainer = this.Panel1;
            btn.IsDisplay = false;

            if (!this.Page.IsPostBack)
            {
                // compid must be set before the department query below, which filters on it.
                this.compid.iValue = Belneren.Web.Business.Business.Compid;

                btn.DataSchema = "ass0104f";
                AccessRight.SetUserRight(btn);



                string deptid_sql = "select name,deptid from dept where compid = '" + this.compid.iValue + "'";
                this.deptid.DataBind(deptid_sql, true, iItemType.ItemIsString, "0");
                string codeuni_sql = "select othername,code from apcodeb where otherid = 'UNI'";
                this.codeuni.DataBind(codeuni_sql, true, iItemType.ItemIsString, "0");
                string codeasv_sql = "select othername,code from apcodeb where otherid = 'asv'";
                this.codeasv.DataBind(codeasv_sql, true, iItemType.ItemIsString, "0");
                string codeasc_sql = "select othername,code from apcodeb where otherid = 'ASC'";
                this.codeasc.DataBind(codeasc_sql, true, iItemType.ItemIsString, "0");

                compid.iValue = Belneren.Web.Business.Business.Compid;

                if (Request.QueryString["npg"] != "newload")
                {
                    btn.QueryAction();
                    // the asset of the head goes to its improvement lines (ass0104bg, ass0104bf)
                    System.Collections.Specialized.NameValueCollection keys = new System.Collections.Specialized.NameValueCollection();
                    // The keys are read after QueryAction, so they carry whatever compid and
                    // meansid hold once the query has run.
                    keys.Add("compid", compid.iValue);
                    keys.Add("meansid", meansid.iValue);
                    btn.Head2Body = keys;
                    btn.LoadBody();
                }


            }
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {

            btn.BtnClick();

        }
    }
}
