/*
 * Picks the page to forward to from the request's "HD" value and sets this page's title from a
 * message key. The full query string is appended to the chosen page name. The result is kept in
 * the public src field.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

namespace EIPPAD
{
    public class EisHandle : System.Web.UI.Page
    {
        /// <summary>
        /// Stays empty when HD matches none of the six values, and the title is then left
        /// unchanged.
        /// </summary>
        public string src = "";

        protected void Page_Load(object sender, EventArgs e)
        {
            
            // The comparisons are exact and case-sensitive, and the six values differ, so at most
            // one branch runs.
            if (Request["HD"].ToString() == "RiCheng" ) 
            {
                // Example: for "HD=RiCheng&id=5", src becomes "RiCheng.aspx?HD=RiCheng&id=5", so
                // HD itself is passed on too.
                src = "RiCheng.aspx?" + this.Request.QueryString;
                Title = Belneren.Web.Utility.iMessage.GetTitle("EIS_EisHandle_dateplan");
            }
            if (Request["HD"].ToString() == "GongGao")
            {
                src = "GongGao.aspx?" + this.Request.QueryString;
                Title = Belneren.Web.Utility.iMessage.GetTitle("EIS_EisHandle_lookmemo");
            }
            if (Request["HD"].ToString() == "Alerts")
            {
                src = "OpenAlerts.aspx?" + this.Request.QueryString;
                Title = Belneren.Web.Utility.iMessage.GetTitle("EIS_EisHandle_recmessage");
            }
            if (Request["HD"].ToString() == "set")
            {
                src = "EisSetingHandle.aspx?" + this.Request.QueryString;
                // The "set", "tmp" and "RoleSet" cases all use this same title key.
                Title = Belneren.Web.Utility.iMessage.GetTitle("EIS_EisSetting_set");
            }   
            if (Request["HD"].ToString() == "tmp")
            {
                src = "tmpPerset.aspx?" + this.Request.QueryString;
                Title = Belneren.Web.Utility.iMessage.GetTitle("EIS_EisSetting_set");
            }
            if (Request["HD"].ToString() == "RoleSet")
            {
                src = "tmpRole.aspx?" + this.Request.QueryString;
                Title = Belneren.Web.Utility.iMessage.GetTitle("EIS_EisSetting_set");
            }
            
        }
    }
}
