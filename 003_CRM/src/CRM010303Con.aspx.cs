/*
 * Renders a two-level checkbox tree into MainTable. Each apcodeb code with otherid 'oap' that has
 * at least one crmcontect row becomes a header row, followed by a detail row that lists those
 * contacts. The header image calls ShowNodes with "TR_" plus the code, which is the ID given to
 * the detail row. The header checkbox calls SelectCHK with the bare code. Codes with no matching
 * contacts add no rows, and because Page_Load has no IsPostBack check, the tree is rebuilt on
 * every request.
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
using Belneren.Web.Business;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Upload;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;

namespace CRM
{
    public partial class CRM010303Con : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            string snl="select id,userid,email,codeoap from crmcontect";
            string oapsnl = "select othername,code from apcodeb where otherid='oap'";
            BaseDataProvider db = DbSelector.GetDbClass();
            // Both tables are loaded once up front, and contacts are then matched to codes in
            // memory with DataTable.Select rather than one query per code.
            DataTable dt = db.GetDataTable(snl);
            DataTable oapdt = db.GetDataTable(oapsnl);
            foreach (DataRow dr in oapdt.Rows)
            {
                // Select returns an empty array, not null, when nothing matches, so the Length
                // test is what skips a code; for example, a code 'A1' with no crmcontect row whose
                // codeoap is 'A1' adds nothing to the table.
                DataRow[] drs = dt.Select("codeoap='" + dr["code"] + "'");
                if (drs != null && drs.Length>0)
                {
                    TableRow tr = new TableRow();
                    TableCell td = new TableCell();
                    HtmlImage imgobj = new HtmlImage();
                    imgobj.Border = 0;
                    imgobj.Src = "images/open.gif";
                    imgobj.Attributes["onclick"] = "ShowNodes('TR_" + dr["code"].ToString() + "',this)";
                    td.Controls.Add(imgobj);
                    tr.Cells.Add(td);
                    td = new TableCell();
                    CheckBox cb = new CheckBox();
                    cb.TextAlign = TextAlign.Right;
                    cb.Text = dr["othername"].ToString();
                    cb.Attributes["onclick"] = "SelectCHK('" + dr["code"].ToString() + "',this)";
                    td.Controls.Add(cb);
                    tr.Cells.Add(td);
                    MainTable.Rows.Add(tr);
                    //表示数据行
                    tr = new TableRow();
                    tr.ID = "TR_" + dr["code"].ToString();
                    // An empty first cell keeps the nested contact table under the checkbox column
                    // rather than under the image column.
                    td = new TableCell();
                    tr.Cells.Add(td);
                    td = new TableCell();
                    Table itemdg = new Table();
                    foreach (DataRow thdr in drs)
                    {
                        TableRow thtr = new TableRow();
                        TableCell thtd = new TableCell();
                        // A 15-pixel blank cell indents each contact's checkbox inside the nested
                        // table.
                        thtd.Width = Unit.Pixel(15);
                        thtd.Text = "&nbsp;";
                        thtr.Cells.Add(thtd);
                        thtd = new TableCell();
                        cb = new CheckBox();
                        cb.TextAlign = TextAlign.Right;
                        // Each contact checkbox shows the userid, and the email address appears
                        // only as its tooltip.
                        cb.Text = thdr["userid"].ToString();
                        cb.ToolTip = thdr["email"].ToString();
                        thtd.Controls.Add(cb);
                        thtr.Cells.Add(thtd);
                        itemdg.Rows.Add(thtr);
                    }
                    td.Controls.Add(itemdg);
                    tr.Cells.Add(td);
                    MainTable.Rows.Add(tr);
                }                
            }
            // The tables and the provider are released only after every row is built, because the
            // loop reads from both.
            dt.Dispose();
            oapdt.Dispose();
            db.Disconnect();
            db.Dispose();
        }         
    }
}
