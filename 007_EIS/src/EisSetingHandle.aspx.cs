/*
 * Shows the signed-in user on a label: on each load it joins a localized caption, a full-width
 * colon and the name from EisShare.UserName.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

namespace EIS
{
    public partial class EisSetingHandle : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            iUserName.iValue = Belneren.Web.Utility.iMessage.GetTitle("EIS_EisSetingHandle_user") + "：" + EisShare.UserName();
        }
    }
}
