/*
 * Accepts a file upload with progress tracking and records it in a table named by the caller. The
 * first request creates an UploadFileInfo under a new GUID, caches it for ten days and writes the
 * GUID to the hidden UploadID field; each postback takes the same object back from the cache. The
 * upload button's handler checks the table name and extension, saves the file under UploadedFiles,
 * inserts a row whose new id comes from lastval, and hands the name and id back to the opening
 * dialog. getProcess lets client script poll the progress of the cached object.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.Upload;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using System.IO;
using Belneren.Web.Business;
using System.Text.RegularExpressions;
using System.Text;
using Npgsql;
using NpgsqlTypes;
using System.Data.Common;
using System.Web.Services;
using System.Web.Script.Serialization;
using System.Runtime.InteropServices;

namespace CRM
{
    public class UploadFile : System.Web.UI.Page
    {
        protected HtmlForm Upload_Form;
        protected ScriptManager ScriptManager1;
        protected HtmlInputFile m_file;
        protected Button UpBtn;

        /// <summary>
        /// 上传文件信息类
        /// </summary>
        private UploadFileInfo uFileInfo = null;

        /// <summary>  
        ///结构体转byte[]   
        /// </summary>  
        /// <param name="sIn">要转换的结构体</param>  
        /// <returns>转换后的byte[]</returns>  
        public byte[] ToByte(object sIn, int nLen)
        {
            // Copies the struct into an unmanaged block of nLen bytes and then into the returned
            // array. nLen should equal the struct's marshaled size, and the block is freed in
            // finally even if marshaling throws.
            IntPtr pNativeData = IntPtr.Zero;
           byte[] buf = new byte[nLen];
            try
            {                 
                pNativeData = Marshal.AllocHGlobal(nLen);                  
                Marshal.StructureToPtr(sIn, pNativeData, true);
                Marshal.Copy(pNativeData, buf, 0, nLen);            
            }
            finally
            {
                if (pNativeData != IntPtr.Zero)
                    Marshal.FreeHGlobal(pNativeData);
            }
            return buf;
        }

        /// <summary>  
        /// Byte转化为anytype  
        /// </summary>  
        /// <param name="rawdatas">接收数据缓冲区</param> 
        /// <param name="anytype">转换类型</param>  
        /// <returns></returns>  
        public object ToObject(Byte[] rawdatas, Type anytype)
        {            
            int rawsize = Marshal.SizeOf(anytype);
            // A buffer shorter than the struct's marshaled size gives null. A longer buffer is
            // read only up to that size; for example, an 8-byte struct taken from 10 bytes uses
            // bytes 0 to 7.
            if (rawsize > rawdatas.Length)
                return null;
            IntPtr buffer = Marshal.AllocHGlobal(rawsize);
            Marshal.Copy(rawdatas, 0, buffer, rawsize);
            object retobj = Marshal.PtrToStructure(buffer, anytype);
            Marshal.FreeHGlobal(buffer);
            return retobj;
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            //进度条按钮默认隐藏
            UpBtn.Attributes.Add("style", "display:none;");

            if (!IsPostBack)
            {
                UploadFileInfo uploadF = new UploadFileInfo();

                //缓存
                uploadF.strFileGuid = Guid.NewGuid().ToString();
                // The temp folder is named after the GUID. The GUID is also emitted as the
                // UploadID field so that later postbacks and getProcess find this cache entry.
                uploadF.strTempDir = Server.MapPath("TempUpload/" + uploadF.strFileGuid + "//");
                ClientScript.RegisterHiddenField("UploadID", uploadF.strFileGuid);

                //最大允许上传的文件大小
                uploadF.MaxSize = 20;
                // The entry has an absolute expiry of ten days, no sliding window and high
                // priority. The key is a fresh GUID, so Add does not meet an earlier entry.
                HttpContext.Current.Cache.Add(uploadF.strFileGuid, uploadF, null, DateTime.Now.AddDays(10), TimeSpan.Zero, System.Web.Caching.CacheItemPriority.High, null);
                
            }
            else
            {
                try
                {
                    // The cache indexer gives null for a missing or expired entry, which leaves
                    // uFileInfo null; any exception here is swallowed with the same result.
                    uFileInfo = (UploadFileInfo)HttpContext.Current.Cache[HttpContext.Current.Request["UploadID"]];
                }
                catch
                {
                }
            }
        }

        protected void UpBtn_Click(object sender, EventArgs e)
        {
            string sessionid = Request["sessionid"];
            string tablename = Request["tablename"];

            // An empty or missing sessionid skips the upload and only shows a prompt to choose a
            // file.
            if (sessionid != null && sessionid != "")
            {
                // The table name is concatenated into the insert, so it must be a plain
                // identifier: crmdmsfile passes, while crm file or a;b fails.
                if (tablename == null || !Regex.IsMatch(tablename, "^[A-Za-z_][A-Za-z0-9_]*$"))
                {
                    iMessage.MsgBox(this, "上傳失敗！");
                    return;
                }

                string strExt = (uFileInfo.strExtensionName ?? "").TrimEnd();
                // The extension, with trailing spaces trimmed, is compared case-insensitively
                // against server-side page and configuration types, so ASPX is refused and pdf is
                // accepted.
                if (Regex.IsMatch(strExt, "^(aspx?|asmx|ashx|ascx|asax|axd|master|config|cshtml|vbhtml|svc|soap|rem|xamlx|xoml|cer|asa|cdx|shtml?|stm)$", RegexOptions.IgnoreCase))
                {
                    iMessage.MsgBox(this, "上傳失敗！");
                    return;
                }

                string strPath = Path.Combine(MapPath("."), "UploadedFiles");
                // Stored names take the form yyyyMMddHHmmss_<guid>.<ext>.
                string FileName = DateTime.Now.ToString("yyyyMMddHHmmss") + "_" + uFileInfo.strFileGuid + "." + uFileInfo.strExtensionName;

                uFileInfo.SaveAs(strPath, FileName);
                string filePath = Path.Combine(strPath, FileName);

                byte[] fileData = null;
                // Only crmdmsfile keeps the bytes in the database. They are read back from the
                // saved file, up to iTotalBytes bytes.
                if (tablename == "crmdmsfile")
                {
                    StreamReader sr = new StreamReader(filePath);
                    BinaryReader br = new BinaryReader(sr.BaseStream, Encoding.Default);
                    fileData = br.ReadBytes(Convert.ToInt32(uFileInfo.iTotalBytes));
                    br = null;
                    sr.Dispose();
                }

                string strFileExtension = Path.GetExtension(filePath);
                // The name that gets recorded is the generated one from the saved path. Quotes are
                // stripped because the name is later placed inside a double-quoted script string.
                string realFileName = Path.GetFileName(filePath);
                //避免出現引號 影響XML
                realFileName = realFileName.Replace("'", "");
                realFileName = realFileName.Replace("\"", "");

                //写入DB
                string Sql = "";

                if (tablename == "crmdmsfile")
                {
                    // lastval returns the value this session's insert most recently drew from a
                    // sequence, and the code uses it as the new row's bodyNo.
                    Sql = "insert into " + tablename + "(sessionid,filename,filecontent,filepath)" +
                       "values(@sessionid,@filename,@filecontent,@filepath);select lastval();";
                }
                else
                {
                    Sql = "insert into " + tablename + "(sessionid,filename,filepath)" +
                       "values(@sessionid,@filename,@filepath);select lastval();";
                }

                BaseDataProvider db;
                // crmdmsfile uses LoginUser.DefaultConnectString, the same connection CRM010501
                // reads those attachments with. Other tables use the default provider, as
                // CRM010303Reader does for crmmailsfile.
                if (tablename == "crmdmsfile")
                {
                    db = DbSelector.GetDbClass(LoginUser.DefaultConnectString);
                }
                else
                {
                    db = DbSelector.GetDbClass();
                }

                NpgsqlCommand cmd = (NpgsqlCommand)db.GetCommand(Sql);
                cmd.CommandText = Sql;

                NpgsqlParameter myparm = new NpgsqlParameter();
                myparm.ParameterName = "@sessionid";
                myparm.NpgsqlDbType = NpgsqlDbType.Varchar;
                myparm.Value = sessionid;
                cmd.Parameters.Add(myparm);

                myparm = new NpgsqlParameter();
                myparm.ParameterName = "@filename";
                myparm.NpgsqlDbType = NpgsqlDbType.Varchar;
                myparm.Value = realFileName;
                cmd.Parameters.Add(myparm);

                if (tablename.ToLower() == "crmdmsfile")
                {
                    myparm = new NpgsqlParameter();
                    myparm.ParameterName = "@filecontent";
                    myparm.NpgsqlDbType = NpgsqlDbType.Bytea;
                    myparm.Value = fileData;
                    cmd.Parameters.Add(myparm);
                }

                myparm = new NpgsqlParameter();
                myparm.ParameterName = "@filepath";
                myparm.NpgsqlDbType = NpgsqlDbType.Varchar;
                myparm.Value = filePath;
                cmd.Parameters.Add(myparm);

                string bodyNo = "";
                if (cmd.Connection.State == ConnectionState.Closed)
                {
                    cmd.Connection.Open();
                }
                try
                {

                    bodyNo = cmd.ExecuteScalar().ToString();
                }
                catch (Exception ex)
                {
                    // The message is registered and the exception rethrown, so the dialog-closing
                    // script below is not reached.
                    iMessage.MsgBox(this, ex.Message);

                    throw ex;
                }
                finally
                {
                    cmd.Connection.Close();
                    cmd.Dispose();
                }

                // Returns the name and id to the opener as one string separated by __@@__, for
                // example <stored name>__@@__17, then closes the dialog.
                string script = "var imd = new iModalDialog();" +
                                    "imd.setArgument(\"returnValue\",\"" +
                                    realFileName + "__@@__" + bodyNo + "\");" +
                                    "imd.close();";

                iMessage.MsgBox(this, "上傳成功！", script);
            }
            else
            {
                iMessage.MsgBox(this, "請選擇一個你要上傳的文件!");
            }

        }

       
        /// <summary>
        /// Page method polled with the UploadID value. It returns the cached status, speed and
        /// percent joined by commas.
        /// </summary>
        [WebMethod]
        public static string getProcess( string UploadID)
        {
            UploadFileInfo myFiles = (UploadFileInfo)HttpContext.Current.Cache[UploadID];
            return myFiles.Status + "," + myFiles.fSpeed + "," + myFiles.iPercent;
        }
        
    }

}
