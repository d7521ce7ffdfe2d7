/*
 * Two button handlers rewrite the titlekey and abortname fields of apmodel records from
 * iXmlProvider, skipping rows whose pid is GEN, then write ok to the response.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.DataAccess;


namespace BelnerenEngineSln
{
    public partial class WebForm2 : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected Button Button1;
        protected Button Button2;

        protected void Page_Load(object sender, EventArgs e)
        {

        }
        protected void Button1_Click(object sender, EventArgs e)
        {
            DataRow[] arData = iXmlProvider.SelectRecords("apmodel", "pid<>'GEN'");
            foreach (DataRow r in arData)
            {
                // Every selected row is overwritten, so pid AP and pgid 12 give titlekey PG_AP_12
                // and abortname PG_Help_12.
                r["titlekey"] = "PG_" + r["pid"].ToString() + "_" + r["pgid"].ToString();
                  r["abortname"] = "PG_Help_" + r["pgid"].ToString();
            }
            Response.Write("ok");
        }
        protected void Button2_Click(object sender, EventArgs e)
        {
            DataRow[] arData = iXmlProvider.SelectRecords("apmodel","pid<>'GEN'");
            foreach (DataRow r in arData)
            {
                // Only a titlekey still in the form PG_ plus pgid is rewritten, so PG_12 becomes
                // PG_AP_12 while any other key, including one already rewritten, stays as it is.
                if (r["titlekey"].ToString() == "PG_" + r["pgid"].ToString())
                {
                    r["titlekey"] = "PG_" + r["pid"].ToString() + "_" + r["pgid"].ToString();
                }
            }
            Response.Write("ok");
        }
    }
}
