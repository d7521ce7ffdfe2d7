using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Web;
using System.Web.UI;

namespace EIPFREE
{
    /// <summary>
    /// The verification code of the login pages (EIPFREE, EIPPAD, EIS): each request makes a new code
    /// of four characters, keeps it in Session["code"], which LoginInSystem compares with the code it
    /// is sent (ignoring case), and answers it as a picture.
    /// </summary>
    public class VerifyCode : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            const string chars = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789";
            Random rnd = new Random();
            string code = "";
            for (int i = 0; i < 4; i++)
                code += chars[rnd.Next(chars.Length)];
            Session["code"] = code;

            using (Bitmap bmp = new Bitmap(64, 24))
            using (Graphics g = Graphics.FromImage(bmp))
            using (Font font = new Font(FontFamily.GenericMonospace, 13, FontStyle.Bold))
            using (MemoryStream ms = new MemoryStream())
            {
                g.Clear(Color.White);
                for (int i = 0; i < 6; i++)
                    g.DrawLine(Pens.Silver, rnd.Next(64), rnd.Next(24), rnd.Next(64), rnd.Next(24));
                g.DrawString(code, font, Brushes.DarkBlue, 4, 2);
                bmp.Save(ms, ImageFormat.Png);
                Response.Clear();
                Response.ContentType = "image/png";
                Response.Cache.SetCacheability(HttpCacheability.NoCache);
                Response.BinaryWrite(ms.ToArray());
            }
        }
    }
}
