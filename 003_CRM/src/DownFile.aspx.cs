/*
 * Sends a stored mail attachment to the browser as a download. The sessionid and bodyno request
 * values pick one crmmailsfile row, the file at its stored path is read into memory, and the bytes
 * are written with attachment headers. If the file is missing, a message box is shown instead; if
 * no row matches, the page renders as usual.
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
using System.Data.SqlClient;
using System.Data.OleDb;

namespace CRM
{
public class DownFile : System.Web.UI.Page
{
      protected System.Web.UI.HtmlControls.HtmlForm form1;

      protected void Page_Load(object sender, EventArgs e)
     {

       BaseDataProvider objData = Belneren.Web.DataAccess.DbSelector.GetDbClass(LoginUser.DefaultConnectString);
       // Doubling single quotes keeps the value inside the SQL string literal; a missing parameter
       // becomes an empty string.
       string sSessionId = (Request["sessionid"] ?? "").Replace("'", "''");
       long lBodyNo;
       // A missing or non-numeric bodyno leaves lBodyNo at 0, so the query asks for bodyno=0.
       long.TryParse(Request["bodyno"], out lBodyNo);
       string sSql = "select filename,filepath from crmmailsfile ";
       sSql = sSql + " where sessionid='" + sSessionId + "' and bodyno=" + lBodyNo.ToString();
       IDataReader SourceRead = null;
       SourceRead = objData.GetDataReader(sSql);
       if (SourceRead.Read())
       {
           // Column 1 is filepath and is used as the disk path; column 0, filename, only names the
           // download.
           string sFileName = SourceRead[1] is DBNull ? "" : SourceRead[1].ToString();
           if (System.IO.File.Exists(sFileName))
           {
               System.IO.FileStream fs = new System.IO.FileStream(sFileName, System.IO.FileMode.Open);
               // Convert.ToInt32 throws for files longer than Int32.MaxValue bytes.
               byte[] bytes = new byte[System.Convert.ToInt32(fs.Length)];
               fs.Read(bytes, 0, bytes.Length);
               fs.Close();

               Response.ClearContent();
               Response.ClearHeaders();
               Response.ContentType = "application/octet-stream";
               Response.AddHeader("Content-Disposition", "attachment; filename=" + SourceRead[0].ToString());
               Response.AddHeader("Content-Length", bytes.Length.ToString());
               Response.Flush();
               Response.BinaryWrite(bytes);
               Response.Flush();
               Response.Close();
           }
           else
           {
               Belneren.Web.Utility.iMessage.MsgBox(this, "該附件已經沒有找到！");
           }
       }
       SourceRead.Close();
       objData.Disconnect();
       objData.Dispose();

     }
}
}
