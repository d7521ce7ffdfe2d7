/*
 * Picks the pages a review screen shows for one document by looking up programid through
 * iXmlProvider. When a program row exists, srcHead gets a display page and srcCheck gets
 * CheckForm.aspx, each followed by the whole incoming query string. Both stay empty when the
 * lookup returns null.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.OleDb;

namespace Belneren.Web.WorkFlow
{
    public partial class CheckHandle : System.Web.UI.Page
    {
        public string srcHead = "";
        public string srcCheck = "";
        protected void Page_Load(object sender, EventArgs e)
        {
            string programid = Request["programid"];

            string Hid = Request["Hid"];
            string compid = Request["compid"];

            DataRow drw = null;
            drw = Belneren.Web.DataAccess.iXmlProvider.SelectDataRowProgramm(programid);

            if (drw != null)
            {
                string pid = drw["pid"].ToString();
                string codePt = drw["codept"].ToString();
                string codeAP = drw["codeap"].ToString();
                string headPage = "";
                // codept 14, 01, 20 and 17 lead to checkhandle1.aspx, while 11 and 09 lead to
                // checkhandle2.aspx. 12 or any other value leaves headPage empty, so srcHead is
                // just the query string.
                switch (codePt)
                {
                    case "14"://表头
                    case "01":
                    case "20"://多文件界面
                        headPage = "checkhandle1.aspx?";
                        break;
                    case "11":
                    case "09":
                        headPage = "checkhandle2.aspx?";
                        break;
                    case "17":
                        headPage = "checkhandle1.aspx?";
                        break;
                    case "12":
                        break;
                }

                srcHead = headPage + Request.QueryString.ToString();
                //赋值是转跳到checkform,审核时为了显示界面，需要转跳其他界面
                srcCheck = "CheckForm.aspx?" + Request.QueryString.ToString();
            }

        }


    }
}
