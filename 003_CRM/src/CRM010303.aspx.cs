/*
 * Code-behind for a page that declares only its form and runs no server-side logic on load or on
 * postback.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using Belneren.Web.Utility;
using Belneren.Web.Business;


namespace CRM
{
    public class CRM010303 : System.Web.UI.Page
    {
        protected HtmlForm form1;

        protected void Page_Load(object sender, EventArgs e)
        {

        }

    }
}
