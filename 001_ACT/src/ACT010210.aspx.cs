/*
 * Moves the actprocessb rows of the current company from an old course id to a new one within a
 * date range. Page_Load defaults both dates to today and points the newcourseid lookup at its
 * schema field. Run builds one UPDATE, executes it and shows a message box if it throws.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using Belneren.Web;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;

namespace ACT
{
    public partial class ACT010210 : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
 
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ACT010210";
                ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);
                // Start and end both default to today, so an unchanged form covers a single day.
                endddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);

                newcourseid.DataSchema = "ACT010210";
                newcourseid.FieldID = "newcourseid";
                newcourseid.Parameters = "&apfieldtablename=apfieldquery";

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
                    strSql = "update actprocessb set courseid = '" + SqlText(newcourseid.iValue) + "' where compid = '" + SqlText(Business.Compid);
                    // BETWEEN includes both end dates. The trailing subquery makes the update
                    // change nothing when actcourseb already has any row for this company and the
                    // old course id: with one such row count(*) is 1, the condition is false and
                    // no row is updated.
                    strSql += "' and courseid='" + SqlText(oldcourseid.iValue) + "' and ddate between '" + SqlText(ddate.iValue) + "' and  '" + SqlText(endddate.iValue) + "' and (select count(*) from actcourseb b where b.compid='" + SqlText(Business.Compid) + "' and b.courseid='" + SqlText(oldcourseid.iValue) + "')=0";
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
                        // Reached after both the success path and the caught failure.
                        myDb.Disconnect();
                    }
                    break;
            }
        }

        private static string SqlText(string value)
        {
            // Doubles single quotes so each value stays one literal; null becomes an empty string.
            return value == null ? "" : value.Replace("'", "''");
        }

    }

}
