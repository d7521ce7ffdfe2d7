/*
 * Shows a month calendar of one employee's sales-calendar entries, with the employee picked from a
 * user drop-down. Every load, postbacks included, queries apsalecalendar for the selected user
 * into a stored table. DayRender reads that table while it draws each day cell.
 */
using System;
using System.Configuration;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Business;
using Belneren.Web.Utility;

namespace EIPFREE
{
    public class apCalendar : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected ScriptManager ScriptManager1;
        protected iDropDownList userid;
        protected UpdatePanel UpdatePanel1;
        protected Calendar Calendar1;
        protected Button RefreshBtn;

        /// <summary>
        /// Filled by getCanlendar during Page_Load and read by Calendar1_DayRender, which runs
        /// later while the page renders; it stays null until the query runs.
        /// </summary>
        private DataTable _dtCalendar = null;
        private DataTable dtCalendar
        {
            get { return _dtCalendar; }
        }
        protected void Page_Load(object sender, EventArgs e)
        {
            string sql = "";
            if (!IsPostBack)
            {
                // On first load the calendar opens at today's month and the user list is bound
                // from the configured user table.
                this.Calendar1.VisibleDate = System.DateTime.Today;
                sql = "select empid as userid,empname as uname from fn_getemp('" + Business.Userid + "','" + LoginUser.ApplicationId + "')";
                sql = "select " + SystemSettings.UserIDField + " as userid," + SystemSettings.UserNameField + " as uname " +
                         " from  " + SystemSettings.UserTableName;
                userid.DataBind(sql, false, Belneren.Web.iItemType.ItemIsString, Business.Userid);
            }
            // Runs outside the IsPostBack check, so a changed user selection takes effect on the
            // postback that follows it.
            getCanlendar("");
        }

        private void getCanlendar(string YYMM)
        {
            string sql = "select title,ddate from apsalecalendar where empid = '" + (userid.iValue ?? "").Replace("'", "''") + "'";
            string sCompid = System.Configuration.ConfigurationManager.AppSettings["UserCompField"];
            // The company filter is added only when the UserCompField app setting is non-empty.
            if (!string.IsNullOrEmpty(sCompid)) sql += " and compid='" + (LoginUser.ApplicationId ?? "").Replace("'", "''") + "'";
            BaseDataProvider prod = DbSelector.GetDbClass();
            _dtCalendar = prod.GetDataTable(sql);
            prod.Disconnect();
            prod.Dispose();
        }


        protected void Calendar1_DayRender(object sender, DayRenderEventArgs e)
        {
            System.Web.UI.WebControls.CalendarDay day = e.Day;
            System.Web.UI.WebControls.TableCell cell = e.Cell;
            string docNo_date;
            string pDate;
            string pToolTip;
            DataRow[] drfound;
            string[] pContent;
            if (day.IsOtherMonth)
            {
                // Days from neighbouring months are blanked and get no click handler.
                cell.Controls.Clear();

            }
            else
                try
                {
                    // Builds a slash-separated date to match the ddate text; quoting the slashes
                    // keeps them literal whatever the culture's date separator is.
                    docNo_date = day.Date.ToString("yyyy'/'MM'/'dd").Replace("-", "/");
                    pDate = "";
                    pToolTip = "";
                    if (dtCalendar != null)
                    {
                        // Only the first matching row is used, and its title holds comma-separated
                        // entries.
                        drfound = dtCalendar.Select("ddate='" + docNo_date + "'");
                        if (drfound != null && drfound.Length > 0)
                        {
                            pContent = drfound[0]["title"].ToString().Split(',');
                            foreach (string ss in pContent)
                                if (ss != "")
                                {
                                    // Each entry shows at most its first three characters plus an
                                    // ellipsis, e.g. title Meeting,Call gives
                                    // Mee...<br>Cal...<br>, while the tooltip keeps the full
                                    // Meeting and Call on separate lines.
                                    pDate += (ss.Length > 3 ? ss.Substring(0, 3) : ss) + "...<br>";
                                    pToolTip += ss + "\n";
                                }
                        }
                    }
                    cell.Style.Add("cursor", "pointer");
                    Label lab = new Label();
                    lab.Style.Add("word-break", "keep-all");
                    lab.Text = "<br />" + pDate;
                    // Days with entries open on a single click, and empty days need a double
                    // click.
                    if (pDate != "")
                    {
                        cell.Attributes["onclick"] = "openDoc('" + docNo_date + "')";

                    }
                    else
                    {
                        cell.Attributes["ondblclick"] = "openDoc('" + docNo_date + "')";
                    }

                    cell.ToolTip = pToolTip;
                    cell.Controls.Add(lab);
                }
                catch (Exception ex)
                {
                    // Errors are shown in a message box and do not stop the render.
                    iMessage.MsgBox(this, ex.Message);
                }
        }



        protected void userid_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        protected void RefreshBtn_Click(object sender, EventArgs e)
        {

        }


    }
}
