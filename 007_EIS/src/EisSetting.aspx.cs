/*
 * Lets the signed-in user turn the closefrontmenu flag on or off in their DeskTopH row. The first
 * load reads the stored value into the check box, using "0" when no row exists. Saving updates the
 * row, inserts one when the update touched nothing, and then shows either the success text or the
 * exception message in a message box.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text;

namespace EIS
{
	public partial class EisSetting : System.Web.UI.Page
	{
        /// <summary>
        /// Doubles single quotes so a value can sit between quotes in the SQL below, and turns null
        /// into an empty string; for example O'Neil becomes O''Neil.
        /// </summary>
        private static string SqlText(string value)
        {
            return (value ?? "").Replace("'", "''");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                Belneren.Web.DataAccess.BaseDataProvider bd = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                SaveBtn.Text = Belneren.Web.Utility.iMessage.GetTitle("EIS_save");
                string sql = "select closefrontmenu from DeskTopH where userid='" + SqlText(Belneren.Web.Business.Business.Userid) + "'";
                object o = bd.ExecuteScalar(sql);
                bd.Disconnect(); bd.Dispose();
                // ExecuteScalar yields null when the user has no DeskTopH row, so such a user sees
                // the box unchecked.
                if (o != null)
                {
                    CloseFrontMenu.iValue = (string)o;
                }
                else
                {
                    CloseFrontMenu.iValue = "0";
                }
                o = null;
            }
        }

        protected void SaveBtn_Click(object sender, EventArgs e)
        {
            try
            {
                string sql = "Update desktoph set closefrontmenu='" + SqlText(CloseFrontMenu.iValue) + "'";
                sql = sql + " where userid='" + SqlText(Belneren.Web.Business.Business.Userid) + "';";
                Belneren.Web.DataAccess.BaseDataProvider bd = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                // A zero row count means this user has no DeskTopH row yet, so the insert creates
                // one with empty Area1 to Area4 columns.
                if (bd.ExecuteSQL(sql) == 0)
                {
                    sql = "insert into desktoph(userid,closefrontmenu,Area1,Area2,Area3,Area4)values('" + SqlText(Belneren.Web.Business.Business.Userid) + "','" + SqlText(CloseFrontMenu.iValue) + "','','','','')";
                    bd.ExecuteSQL(sql);
                }

                bd.Disconnect(); bd.Dispose();
                Belneren.Web.Utility.iMessage.MsgBox(this, Belneren.Web.Utility.iMessage.GetString("Save_Success"));
            }
            catch (Exception ex)
            {
                Belneren.Web.Utility.iMessage.MsgBox(this, ex.Message);
            }
        }
	}
}
