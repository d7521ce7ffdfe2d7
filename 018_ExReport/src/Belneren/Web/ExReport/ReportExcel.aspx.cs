/*
 * Passes the report page's query parameters to client script. On the first request the toolbar
 * gets the report id from gid and the current user. On every request an Hdb builds the input table
 * for that id and returns its values; on the first request, a rendermode of print or link swaps in
 * the query string instead. Each remaining key becomes a queryParmeter.Add call registered as a
 * startup script.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.Modular;

namespace Belneren.Web.ExReport
{
    public partial class ReportExcel : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            Hdb hdb = new Hdb();
            if (!IsPostBack)
            {                
                this.btn.DataSchema = Request.QueryString["gid"];
                this.btn.UserID = Business.Business.Userid;
            }

            hdb.Gid = this.btn.DataSchema;
            hdb.FormType = "g";

            hdb.FormTable = this.InputTable;
            System.Collections.Specialized.NameValueCollection values = hdb.GenerateSingleInputTable();
            if (!IsPostBack)
            {
                string renderMode = Request.QueryString["rendermode"];
                if (renderMode == "print" || renderMode == "link")
                {
                    values = Request.QueryString;
                }

            }
            string paramerstr = "";
            foreach (string key in values.AllKeys)
            {
                // gid and rendermode are matched case-insensitively and skipped; both key and
                // value are JavaScript-escaped.
                if (key != null && key.ToLower() != "gid" && key.ToLower() != "rendermode")
                {
                    paramerstr += "queryParmeter.Add(\"" + HttpUtility.JavaScriptStringEncode(key) + "\",\"" + HttpUtility.JavaScriptStringEncode(values[key]) + "\")\n";
                }               
            }
            if (!string.IsNullOrEmpty(paramerstr))
            {
                this.ClientScript.RegisterStartupScript(typeof(string), "queryscript", paramerstr, true);
            }
        }
    }
}
