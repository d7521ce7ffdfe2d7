/*
 * Runs a monthly batch for the current company. On Run it calls the database function sp_ass0203
 * with the company id and the month in YearMonth, shows the returned table in the grid, and
 * reports success or failure in a message box.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web;

namespace Asset
{
    public partial class BatchProcessPage : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            Grid1.Attributes["bordercolor"] = "#666666";

            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0203";
                AccessRight.SetUserRight(btn);
                // YearMonth starts at the current month for the CN region.
                YearMonth.iValue = iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region);
            }
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            switch (btn.ButtonID)
            {
                case iButtonID.Run:

                    string SqlStr = "";
                    // Quotes in the month are doubled, and an unset month is sent as an empty
                    // string.
                    SqlStr = "select * from sp_ass0203('" + Belneren.Web.Business.Business.Compid +
                                 "','" + (YearMonth.iValue ?? "").Replace("'", "''") + "')";

                    if(SqlStr!="")
                    {
                        BaseDataProvider dbclsss = DbSelector.GetDbClass();
                        try
                        {
                            DataTable  myview;
                            myview = dbclsss.GetDataTable(SqlStr);
                            this.Grid1.DataSource = myview;
                            this.Grid1.DataBind();
                            btn.MsgBox("執行成功!" );
                        }
                        catch (Exception)
                        { btn.MsgBox("執行失敗!"); }
                        // Disconnect comes after the try/catch, so it runs whether the call
                        // succeeded or failed.
                        dbclsss.Disconnect();
                    }
                    break;
            }
        }

        protected void Grid1_PageIndexChanged(object source, DataGridPageChangedEventArgs e)
        {

        }
    }
}
