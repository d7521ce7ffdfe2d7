/*
 * A page whose load handler is empty, so handling a request adds no output beyond the page's own
 * rendering.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using System.Data.SqlClient;
using System.Data.OleDb;

namespace CRM
{
public class QueryHandle : System.Web.UI.Page
{
     protected System.Web.UI.HtmlControls.HtmlForm form1;

     protected void Page_Load(object sender, EventArgs e)
    {
        
    }
}
}
