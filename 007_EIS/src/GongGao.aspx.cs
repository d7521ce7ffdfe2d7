/*
 * Shows one stored memo on the first load only. The bodyno request value selects a row of
 * apoasmemo, its memo column fills the Memo literal, and its title column becomes the page title.
 * On postback, or when bodyno is missing or empty, nothing is queried and Memo keeps its markup
 * default.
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

namespace EIS
{
    public partial class GongGao : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {

                string bodyno = Request["bodyno"];
                
                if (!string.IsNullOrEmpty(bodyno))
                {
                    string tbName = "apoasmemo";
                    // Single quotes in bodyno are doubled, so the value stays inside one SQL
                    // string literal.
                    string strsql = "select memo,title from " + tbName + " where bodyno='" + bodyno.Replace("'", "''") + "'";
                    BaseDataProvider db = DbSelector.GetDbClass();
                    IDataReader rd = db.GetDataReader(strsql);
                    // Only the first matching row is used. If no row matches, the title and memo
                    // are left unchanged.
                    if (rd.Read())
                    {
                        // Any exception thrown while reading the fields is ignored, and the reader
                        // and connection are still closed below.
                        try
                        {
                            // A DBNull column becomes empty text, because GetString cannot convert
                            // it.
                            if (!(rd[0] is DBNull))
                            {
                                Memo.Text = rd.GetString(0);
                            }
                            else
                            {
                                Memo.Text = "";
                            }
                            if (!(rd[1] is DBNull))
                            {
                                this.Title = rd.GetString(1);
                            }
                            else
                            {
                                this.Title = "";
                            }
                        }
                        catch (Exception)
                        {

                        }
                    }
                    // The reader is closed before the provider disconnects.
                    rd.Close();
                    db.Disconnect();
                }
            }
        }
    }
}
