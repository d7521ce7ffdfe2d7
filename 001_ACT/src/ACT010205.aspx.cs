/*
 * Calls the database function sp_act010205 for the current company and a chosen date. On first
 * load the date defaults to today in the CN region. Query does nothing, and Run builds one select
 * call, executes it with ExecuteScalar and shows a failure message if it throws.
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
using Belneren.Web.DataAccess;

namespace ACT
{
    public partial class ACT010205 : System.Web.UI.Page
    {

        protected void Page_Load(object sender, System.EventArgs e)
        {
            Grid1.Attributes["bordercolor"] = "#666666";
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ACT010205";
                ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);
            }
        }
        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            string strSql;
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    break;
                case iButtonID.Run:
                    strSql = "";
                    // The third argument is a fixed literal passed as is; only the company id and
                    // the date go through SqlText before being spliced in.
                    strSql = "select sp_act010205('" + SqlText(Business.Compid) + "','" + SqlText(ddate.iValue) + "','zzzzzzzzzz')";
                    if (strSql != "")
                    {
                        BaseDataProvider myDb = DbSelector.GetDbClass();
                        try
                        {
                            myDb.ExecuteScalar(strSql);
                        }
                        catch (Exception ex)
                        {
                            btn.MsgBox("執行失敗!");
                        }
                        // Disconnect sits after the try/catch, so it is reached whether the call
                        // succeeded or threw.
                        myDb.Disconnect();
                    }
                    break;
            }
        }

        private static string SqlText(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

    }
}
