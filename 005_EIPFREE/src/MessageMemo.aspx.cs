/*
 * Loads the memo for one body number from the apoasmemo table and shows it in a text box; the
 * number comes from the id request value.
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

namespace EIPFREE
{
    public class MessageMemo : System.Web.UI.Page
    {
        #region "定義變數"
        protected HtmlHead Head1;
        protected HtmlForm Form1;
        protected TextBox memo;
        #endregion

        protected void Page_Load(object sender, EventArgs e)
        {
            string id = Request["id"];
            long bodyno;
            // TryParse keeps the query to digits, and a missing, empty or non-numeric id leaves
            // the text box unchanged.
            if (id != "" && long.TryParse(id, out bodyno))
            {
                string sTable = "apoasmemo";
                string scode = "select memo from " + sTable + " where bodyno=" + bodyno;
                BaseDataProvider prodat = DbSelector.GetDbClass();
                IDataReader dr = prodat.GetDataReader(scode);
                // Only the first row is used, and when no row is found the text is emptied.
                if (dr.Read())
                {
                    if (dr[0] != null)
                        memo.Text = dr[0].ToString();
                    else
                        memo.Text = "";
                }
                else { memo.Text = ""; }
                // The reader is closed before the provider is disconnected and disposed.
                dr.Close();
                prodat.Disconnect();
                prodat.Dispose();
            }
        }
    }
}
