/*
 * Exposes a fixed src value for the page markup; Page_Load does nothing.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;

namespace EIS
{
    public partial class VerifyHandle : System.Web.UI.Page
    {
        public string src = "VerifySend.aspx";
        protected void Page_Load(object sender, EventArgs e)
        {
        }
    }
}
