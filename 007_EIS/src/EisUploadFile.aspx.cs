/*
 * An image upload page whose steps share state through a cache entry. The first GET creates an
 * UploadFileInfo keyed by a new GUID, caches it for ten days and sends the GUID to the browser as
 * the hidden field UploadID. Client script can poll getProcess with that id, and the postback
 * reads the same entry back. UpBtn_Click then saves the image under ProductImages/<storeid>,
 * writes two resized copies through iFunctions.GetMyImg, and hands the three URLs back to the
 * opening window.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.Services;
using System.IO;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.Upload;
namespace EIS
{
    public partial class EisUploadFile : System.Web.UI.Page
    {
        /// <summary>
        /// Filled only on postback, from the cache; it stays null when the lookup fails, and
        /// UpBtn_Click then rejects the upload.
        /// </summary>
        private UploadFileInfo uFileInfo;
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // Previews an image passed in the url parameter, encoded separately for the
                // attribute and for the caption text.
                if (Request["url"] != null && (Request["url"] != ""))
                {
                    Literal1.Text = "<img src=\"" + HttpUtility.HtmlAttributeEncode(Request["url"]) + "\"><br><p align=center>" + HttpUtility.HtmlEncode(Request["url"])+"</p>";
                }
                string strUploadDir = Server.MapPath("TempUpload");

                if (!Directory.Exists(strUploadDir))
                {
                    Directory.CreateDirectory(strUploadDir);
                }
                // This local shadows the uFileInfo field, so the field remains null on the first
                // request.
                UploadFileInfo uFileInfo = new UploadFileInfo();
                uFileInfo.strFileGuid = Guid.NewGuid().ToString();
                // Each upload gets its own temporary folder, TempUpload/<guid>/, under the page's
                // directory.
                uFileInfo.strTempDir = strUploadDir + "/" + uFileInfo.strFileGuid + "/";
                ClientScript.RegisterHiddenField("UploadID", uFileInfo.strFileGuid);
                uFileInfo.MaxSize = 20;//最大上傳限制(大於此值報錯)
                // Absolute expiry ten days ahead with no sliding window; High priority makes
                // eviction under memory pressure less likely than for normal entries.
                HttpContext.Current.Cache.Add(uFileInfo.strFileGuid, uFileInfo, null, DateTime.Now.AddDays(10), System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.High, null);
            }
            else
            {
                try
                {
                    // A missing or expired key gives null; the empty catch also covers a cast
                    // failure if the key maps to another type.
                    this.uFileInfo = (UploadFileInfo)HttpContext.Current.Cache[HttpContext.Current.Request["UploadID"]];
                }
                catch
                { }
            }
        }
        /// <summary>
        /// Static page method for script polling with the hidden UploadID; returns a
        /// comma-separated "Status,fSpeed,iPercent" string.
        /// </summary>
        [WebMethod]
        public static string getProcess(string UploadID)
        { 
            UploadFileInfo myUpload=(UploadFileInfo)HttpContext.Current.Cache[UploadID];
            return myUpload.Status + "," + myUpload.fSpeed + "," + myUpload.iPercent;
        }

        protected void UpBtn_Click(object sender, EventArgs e)
        {
            string webpath = Request["storeid"];
            // storeid is escaped only for the public URL; the file-system path is built from the
            // raw value and checked below.
            string filedir = "http://" + Request.Url.Authority + Request.ApplicationPath + "/ProductImages/" + Uri.EscapeDataString(webpath ?? "") + "/";
            string strSavePath = "";
            if (webpath != null && webpath != "")
            {
                strSavePath = System.IO.Path.Combine(MapPath("../"), "ProductImages");
                if (!Directory.Exists(strSavePath))
                {
                    Directory.CreateDirectory(strSavePath);
                }
                // Full ProductImages path with exactly one trailing separator, so the prefix test
                // below cannot match a sibling folder such as ProductImagesX.
                string strBasePath = System.IO.Path.GetFullPath(strSavePath).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar;
                // GetFullPath resolves ".." segments, and Combine drops the base when storeid is
                // rooted. For example, "shop1" becomes ProductImages\shop1 and passes, while
                // "../bin" or an absolute path lands outside the base and gets the generic
                // message.
                strSavePath = System.IO.Path.GetFullPath(System.IO.Path.Combine(strSavePath, webpath));
                if (!(strSavePath.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar).StartsWith(strBasePath, StringComparison.OrdinalIgnoreCase))
                {
                    iMessage.MsgBox(this, "請選擇一個你要上傳的文件!");
                    return;
                }
                if (!Directory.Exists(strSavePath))
                {
                    Directory.CreateDirectory(strSavePath);
                }
                DateTime t = System.DateTime.Now;
                // Files are named by this 14-digit local timestamp, accurate to the second, plus a
                // suffix.
                string strDateTime = t.ToString("yyyyMMddHHmmss");
                // Accepts only jpg, jpeg, gif, png or bmp in any letter case; the extension is
                // lowercased just for the test, and file names keep its original case.
                if (uFileInfo == null || Array.IndexOf(new string[] { "jpg", "jpeg", "gif", "png", "bmp" }, (uFileInfo.strExtensionName ?? "").ToLowerInvariant()) < 0)
                {
                    iMessage.MsgBox(this, "請選擇一個你要上傳的文件!");
                    return;
                }
                string strMyfilename = strDateTime + "." + uFileInfo.strExtensionName;
                uFileInfo.SaveAs(strSavePath, strMyfilename); //要保存的物理路徑和文件名。 
                string strSourceFilepath = System.IO.Path.Combine(strSavePath, strMyfilename);
                string strMyfilename1 = strDateTime + "_small." + uFileInfo.strExtensionName;
                // The small and large copies fit inside 100x100 and 250x250 boxes with the aspect
                // ratio kept, and are encoded as JPEG whatever extension they are given.
                iFunctions.GetMyImg(strSourceFilepath, System.IO.Path.Combine(strSavePath, strMyfilename1), 100, 100);
                string strMyfilename2 = strDateTime + "_large." + uFileInfo.strExtensionName;
                iFunctions.GetMyImg(strSourceFilepath, System.IO.Path.Combine(strSavePath, strMyfilename2), 250, 250);
                // The URLs are pushed to MyObject in this order: original, small, large.
                // window.returnValue is set to the original's URL before the dialog closes.
                string js = "MyObject.push(\"" + filedir + strMyfilename + "\");";
                js += "MyObject.push(\"" + filedir + strMyfilename1 + "\");";
                js += "MyObject.push(\"" + filedir + strMyfilename2 + "\");";  
                Literal1.Text = "<img src=\"" + filedir + strMyfilename2 + "\"><br><p align=center>" + filedir+ strMyfilename2+"</p>";
                iMessage.MsgBox(this, "上傳成功！", js + "window.returnValue=\"" + filedir + strMyfilename + "\";window.close();");
            }
            else
            {
                iMessage.MsgBox(this, "請選擇一個你要上傳的文件!");
            }
        }
    }
}
