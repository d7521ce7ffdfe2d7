/*
 * Records a doc_track row for the requested fileid, the current user and company, and the current
 * date and time, then redirects to the preview path given in filepath.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.Upload;
using System.Security.Cryptography;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;

namespace CRM
{
    public partial class doc010205n : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            string fpath = Request.QueryString["filepath"];
            string fid = Request.QueryString["fileid"];
            //这里记录访问文档信息
            BaseDataProvider conn = DbSelector.GetDbClass();
            // The quoted slashes in the date format force '/' separators whatever the server
            // culture.
            string sqlstr = "insert into doc_track(fileid,userid,ddate,dtime,compid) values('" + SqlText.Quote(fid) + "','" + SqlText.Quote(Business.Userid) + "','" +
                            System.DateTime.Now.ToString("yyyy'/'MM'/'dd") + "','" + System.DateTime.Now.ToString("HH:mm:ss") +
                            "','" + SqlText.Quote(Business.Compid) + "')";
            conn.ExecuteSQL(sqlstr);
            Response.Redirect("../imagePreview/doc010203/"+fpath);
        }
    }
}
