/*
 * Runs the stored database function sp_act010108 with a source and a target company chosen from
 * two dropdowns. On first load, Page_Load fills both lists from the comp table and preselects the
 * current company as the target. The Run toolbar button builds the call, executes it, and reports
 * a failure in a message box.
 */
using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml.XPath;
using System.Xml.Xsl;

using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;

namespace ACT
{
    public partial class ACT010108 : System.Web.UI.Page
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm Form1;
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::Belneren.Web.Business.sBatchToolBar btn;
        protected global::Belneren.Web.UI.WebControls.iDropDownList compid;
        protected global::Belneren.Web.UI.WebControls.iDropDownList tocompid;

        protected global::Belneren.Web.UI.WebControls.iEditGridView Grid1;
        protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;
        protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;

        protected void Page_Load(object sender, EventArgs e)
        {
            this.Grid1.Attributes["bordercolor"] = "#666666";
            if (!this.Page.IsPostBack)
            {
                this.btn.DataSchema = "ACT010108";
                AccessRight.SetUserRight(this.btn);

                string Sql = "select shortname,compid from comp";
                compid.DataBind(Sql, true);
                // Both lists use the same query, so source and target offer the same companies.
                tocompid.DataBind(Sql, true);

                // Only the target gets a preset company.
                tocompid.iValue = Business.Compid;

            }
        }

        private static string SqlText(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {

            switch (this.btn.ButtonID)
            {
                case iButtonID.Run:
                    string ActionSQL;
                    // Both ids are quote-escaped and passed as string literals; e.g. companies 01
                    // and 02 give select sp_act010108('01','02');
                    ActionSQL = "select sp_act010108('" + SqlText(compid.iValue) + "','" + SqlText(tocompid.iValue) + "');";

                    if (ActionSQL != "")
                    {
                        BaseDataProvider BDP = DbSelector.GetDbClass();
                        try
                        {
                            // The returned scalar is discarded; only whether the call throws
                            // matters.
                            BDP.ExecuteScalar(ActionSQL);
                        }
                        catch (Exception)
                        {                            
                            // Any exception produces one fixed failure message; the exception
                            // details are dropped and nothing is rethrown, so the page still
                            // renders.
                            this.btn.MsgBox("執行失敗!");
                        }
                        // Disconnect runs after the try/catch, whether the call succeeded or was
                        // caught.
                        BDP.Disconnect();
                    }

                    break;
            }
        }

    }
}
