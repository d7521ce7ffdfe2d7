/*
 * Chooses which inner page this frame page shows. The HD request value selects a target .aspx, the
 * incoming query string is appended to it, and the result is stored in the public src field for
 * the page markup to use. The page title is set from a message key that matches the chosen target.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.Utility;
using System.Data.SqlClient;
using Belneren.Web.DataAccess;

namespace EIS
{
    public partial class EisHandle : System.Web.UI.Page
    {
        /// <summary>
        /// Stays empty unless HD matches one of the six values below; in that case the markup gets
        /// an empty source.
        /// </summary>
        public string src = "";

        protected void Page_Load(object sender, EventArgs e)
        {
            // Each check calls Request["HD"].ToString(), so HD must be present in the request. The
            // values compared are all different, so at most one branch runs.
            if (Request["HD"].ToString() == "RiCheng")
            {
                // Example: the query HD=RiCheng&id=5 gives src "RiCheng.aspx?HD=RiCheng&id=5", so
                // the inner page receives HD and every other parameter.
                src = "RiCheng.aspx?" + Request.QueryString;
                this.Title = iMessage.GetTitle("EIS_EisHandle_dateplan");
            }
            if (Request["HD"].ToString() == "GongGao")
            {
                src = "GongGao.aspx?" + Request.QueryString;
                this.Title = iMessage.GetTitle("EIS_EisHandle_lookmemo");
            }
            if (Request["HD"].ToString() == "Alerts")
            {
                src = "OpenAlerts.aspx?" + Request.QueryString;
                this.Title = iMessage.GetTitle("EIS_EisHandle_recmessage");
            }
            if (Request["HD"].ToString()=="set")
            {
                src = "EisSetingHandle.aspx?" + Request.QueryString;
                // The set, tmp and RoleSet targets all use the same title key.
                this.Title = iMessage.GetTitle("EIS_EisSetting_set");
            }
            if (Request["HD"].ToString() == "tmp")
            {
                src = "tmpPerset.aspx?" + Request.QueryString;
                this.Title = iMessage.GetTitle("EIS_EisSetting_set");
            }
            if (Request["HD"].ToString() == "RoleSet")
            {
                src = "tmpRole.aspx?" + Request.QueryString;
                this.Title = iMessage.GetTitle("EIS_EisSetting_set");
            }
        }
    }
}
