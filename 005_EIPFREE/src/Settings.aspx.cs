/*
 * Builds the settings screen, on first load only. It adds a row of tab labels from the user's
 * aptab rows, led by a fixed shortcut tab. It also writes an HTML tree of the user's menus into
 * the BrowserTree literal, with one checkbox per page. The tree groups pages by top-level menu,
 * then by menu code, and then lists pages that fall under none of the codes.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using System.Collections.Specialized;
using System.Text;





namespace EIPFREE
{
    public class Settings : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected ScriptManager ToolkitScriptManager1;
        protected Panel Tc;
        protected Panel pn1;
        protected Panel Tc2;
        protected Panel TabPanel1;
        protected Literal BrowserTree;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                BaseDataProvider prodat = DbSelector.GetDbClass();
                // Single quotes in the user id are doubled so the value stays inside the SQL
                // string literal.
                string scode = "select tabid,tabtitle from aptab where userid='" + (Business.Userid ?? "").Replace("'", "''") + "'";
                IDataReader dr = prodat.GetDataReader(scode);
                Tc.Height = Unit.Pixel(700);
                // The shortcut tab is added before the loop, so it leads the row; its text comes
                // from a message resource key.
                Label newTp = new Label();
                newTp.Text = iMessage.GetString("pop010106_fast");
                newTp.Attributes["onclick"] = "tpClick(this)";
                newTp.ID = "tp_shortcut";
                newTp.Height = Unit.Pixel(700);
                Tc.Controls.Add(newTp);
                while (dr.Read())
                {
                    newTp = new Label();
                    newTp.Text = dr["tabtitle"].ToString();
                    // Each label's ID is tp_ plus its tabid, e.g. tabid 7 gives tp_7.
                    newTp.ID = "tp_" + dr["tabid"].ToString();
                    newTp.Height = Unit.Pixel(700);
                    newTp.Attributes["onclick"] = "tpClick(this)";
                    Tc.Controls.Add(newTp);
                }
                // The reader and provider are released before the tree is built, because the tree
                // uses its own Business calls.
                dr.Close();
                prodat.Disconnect();
                prodat.Dispose();
                StringBuilder sBuild = new StringBuilder();
                DataRow[] drTree = Business.GetSysMenuDataRow(Business.Userid);
                foreach (DataRow dr1 in drTree)
                {
                    sBuild.Append("<li ><span class=\"folder\">" + dr1["name"].ToString() + "</span>");
                    // Holds the menu codes of this top-level menu, keyed by code with the display
                    // name as the value, and each code becomes a folder1 node.
                    NameValueCollection nvc = Business.GetMenuCodeString(dr1["pid"].ToString());
                    if (nvc.Count > 0)
                    {
                        sBuild.Append("<ul >");
                    }
                    string menucode = "";
                    foreach (string sCode in nvc.AllKeys)
                    {
                        if (menucode != "") menucode += " and ";
                        // Builds an exclusion filter over every code seen, e.g. codes A and B give
                        // apmenucode<>'A' and apmenucode<>'B'; it is used below to find the
                        // remaining pages.
                        menucode += "apmenucode<>'" + sCode + "'";
                        sBuild.Append("<li><span class=\"folder1\">" + nvc[sCode] + "</span>");
                        // Gets the pages filed under exactly this code; each becomes a checkbox
                        // named chkpgid holding its pgid, so a form post returns all ticked ids
                        // under one name.
                        DataRow[] dr2 = Business.GetSubMenuDataRow(Business.Userid, dr1["pid"].ToString(), "apmenucode='" + sCode + "'");
                        if (dr2.Length > 0)
                        {
                            sBuild.Append("<ul >");
                        }
                        foreach (DataRow dr3 in dr2)
                        {
                            sBuild.Append("<li><input name=\"chkpgid\" type=\"checkbox\" value=\"" + dr3["pgid"].ToString() + "\" /><span class=\"file\">" + dr3["name"].ToString() + "</span></li>");
                        }
                        if (dr2.Length > 0)
                        {
                            sBuild.Append("</ul >");
                        }
                        sBuild.Append("</li>");
                    }
                    DataRow[] drRest = Business.GetSubMenuDataRow(Business.Userid, dr1["pid"].ToString(), menucode);
                    if (drRest.Length > 0)
                    {
                        // With no codes, no inner list has been opened yet, so one is opened here
                        // for these pages.
                        if (nvc.Count==0)
                        {
                            sBuild.Append("<ul >");
                        }
                        foreach (DataRow dr3 in drRest)
                        {
                            sBuild.Append("<li><input name=\"chkpgid\" type=\"checkbox\" value=\"" + dr3["pgid"].ToString() + "\" /><span class=\"file\">" + dr3["name"].ToString() + "</span></li>");
                        }
                    }
                    sBuild.Append("</ul></li>");
                }

                BrowserTree.Text = sBuild.ToString();
                sBuild = null;
            }

        }
    }
}
