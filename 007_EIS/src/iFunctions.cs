/*
 * Writes a copy of an image file, scaled to fit a given box with its aspect ratio kept, as JPEG.
 */
using System;
using System.Web;
using Belneren.Web.Utility;
using Npgsql;
using NpgsqlTypes;
using Belneren.Web.DataAccess;
using System.Drawing;
namespace EIS
{
    public class iFunctions
    {
        public static void GetMyImg(string SourcePath, string DescPath, int MyWidth, int MyHeight)
        {
            int myHeight = 0;
            int myWidth = 0;
            System.Drawing.Image srcImag = System.Drawing.Image.FromFile(SourcePath);
            int newWidth = srcImag.Width;
            int newHeight = srcImag.Height;
            // The longer side is set to the box size and the other side is scaled with truncating
            // integer division. For a 250x250 box, 800x600 becomes 250x187 and 600x800 becomes
            // 187x250; square images take this branch. Images smaller than the box are enlarged.
            if (newWidth >= newHeight)
            {
                myWidth = MyWidth;
                myHeight = (newHeight * MyWidth) / newWidth;
            }
            else
            {
                myWidth = (newWidth * MyHeight) / newHeight;
                myHeight = MyHeight;
            }

            Image.GetThumbnailImageAbort callb = new Image.GetThumbnailImageAbort(ThumbnailCallback);

            System.Drawing.Image img = srcImag.GetThumbnailImage(myWidth, myHeight, callb, IntPtr.Zero);
            // Disposing the source releases the lock that Image.FromFile holds on the file.
            srcImag.Dispose();
            img.Save(DescPath, System.Drawing.Imaging.ImageFormat.Jpeg);
            img.Dispose();
        }

        /// <summary>
        /// Supplies the abort delegate that GetThumbnailImage requires.
        /// </summary>
        public static bool ThumbnailCallback()
        {
            return true;
        }
    }
}
