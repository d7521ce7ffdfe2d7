/*
 * Lists the courses in the chosen group of actcoudefh that the current company does not yet have
 * in actcourseh. Page_Load sets up the toolbar and the group lookup once. A Query click builds the
 * SQL, fills Grid1 from a DataView or clears it with a no-data message, and then disconnects.
 */
using System;
using System.Data;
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
    public partial class ACT010105 : System.Web.UI.Page
    {

        protected void Page_Load(object sender, EventArgs e)
        {
            Grid1.Attributes["bordercolor"] = "#666666";
            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ACT010105";

                groupid.DataSchema = "ACT010105";
                groupid.FieldID = "groupid";
                groupid.Parameters = "&apfieldtablename=apfieldquery";
            }
        }
        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            string strSql;
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    strSql = "";
                    strSql = "Select courseid,name from actcoudefh where groupid ='" + SqlText(groupid.iValue) + "'";
                    // The NOT IN subquery drops every courseid already held for Business.Compid,
                    // so a course disappears from this list once the company has it; rows come
                    // back sorted by courseid.
                    strSql += " and courseid not in (Select courseid from actcourseh where compid = '" + SqlText(Business.Compid) + "') order by courseid";
                    BaseDataProvider myDb = DbSelector.GetDbClass();
                    DataView myDv = myDb.GetDataView(strSql);

                    if (myDv.Count == 0)
                    {
                        btn.MsgBox(iMessage.GetString("No_Data_Found"));
                        // Binding null empties the grid so rows from an earlier query do not stay
                        // on screen.
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        Grid1.DataSource = myDv;
                        Grid1.DataBind();
                    }
                    // Disconnect runs on both the empty and the filled path before the switch
                    // exits.
                    myDb.Disconnect();
                    break;
            }
        }

        private static string SqlText(string value)
        {
            // Doubles each single quote so the value stays inside one SQL string literal, for
            // example O'Neil becomes O''Neil; a null value becomes an empty string.
            return value == null ? "" : value.Replace("'", "''");
        }

    }
}
