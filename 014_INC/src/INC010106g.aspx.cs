/*
 * Lists incrpth rows in a paged grid, optionally limited by a company range and a hid range, and
 * deletes selected rows through the grid toolbar. GetSql turns the four range inputs into the
 * SqlStr field. Both the toolbar handler and the page-change handler call GetSql first, because
 * the field starts empty on each request. Unlike the incoreset list, no condition is forced here.
 * When all four inputs are empty, the query reads every incrpth row of every company. A query
 * binds from the first page. A confirmed delete passes the grid and the SQL to the toolbar.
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
using System.Data.SqlClient;
using System.Data.OleDb;


namespace INC
{
    public partial class INC010106g : System.Web.UI.Page
    {
        /// <summary>
        /// Holds the SQL last built by GetSql. It is null at the start of each request until GetSql
        /// runs.
        /// </summary>
        string SqlStr;
        protected void Page_Load(object sender, System.EventArgs e)
        {
            Grid1.Attributes["bordercolor"] = "#666666";

            if (!Page.IsPostBack)	//第一次開啟此畫面時,執行一次
            {
                btn.DataSchema = "INC010106g";
                btn.IsDisplay = false; //不執行view data
            }//第一次開啟此畫面時,執行一次						    
        }

        //Grid事件程序
        //Start Page 事件程序
        //指定換頁向前或向後時就會發生Grid1_PageIndexChanged事件
        // This handler is executed when the user goes to a new page in the DataGrid

        protected void Grid1_PageIndexChanged(Object sender, DataGridPageChangedEventArgs e)
        {
            GetSql();
            Grid1.CurrentPageIndex = e.NewPageIndex;
            // Rebind the data once the current page has been set
            Grid1.BindGrid(this.SqlStr);           
        }
        //End Page 事件程序


        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        //--撈主檔資料 串SQL語法
        private void GetSql()
        {
            string QryStr = "";
            // Each range gives one of four cases. Only the end bound gives <=, only the start
            // gives >=, both give between, and neither adds nothing. For example, compid "01" with
            // endcompid "03" gives incrpth.compid between '01' and '03'.
            if (endcompid.iValue != "" && compid.iValue == "")
            {
                QryStr += "incrpth.compid <= '" + SqlEscape(endcompid.iValue) + "' and ";
            }
            else if (endcompid.iValue == "" && compid.iValue != "")
            {
                QryStr += "incrpth.compid >= '" + SqlEscape(compid.iValue) + "' and ";
            }
            else if (endcompid.iValue != "" && compid.iValue != "")
            {
                QryStr += "incrpth.compid between '" + SqlEscape(compid.iValue) + "' and '" + SqlEscape(endcompid.iValue) + "' and ";
            }

            // The hid range is appended after the company range, so when both are set the two
            // conditions are joined by and.
            if (endhid.iValue != "" && hid.iValue == "")
            {
                QryStr += "incrpth.hid <= '" + SqlEscape(endhid.iValue) + "' and ";
            }
            else if (endhid.iValue == "" && hid.iValue != "")
            {
                QryStr += "incrpth.hid >= '" + SqlEscape(hid.iValue) + "' and ";
            }
            else if (endhid.iValue != "" && hid.iValue != "")
            {
                QryStr += "incrpth.hid between '" + SqlEscape(hid.iValue) + "' and '" + SqlEscape(endhid.iValue) + "' and ";
            }

           

            //主檔本體條件
            if (QryStr != "")
            {
                QryStr = " where " + QryStr.Substring(0, QryStr.Length - 5);   //去掉最後and
            }
         
            // hpstr here joins only compid and hid, for example compid=01&hid=A01. It has no type
            // part.
            SqlStr =
              " select incrpth.*  ,'compid=' || incrpth.compid || '&hid=' || incrpth.hid as hpstr  from incrpth " +
               QryStr;
        }//撈主檔資料 串SQL語法

        //Start Toolbar's Button事件程序
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // The SQL is built before the switch, so the query and the delete both use the ranges
            // currently entered.
            GetSql();

            switch (btn.ButtonID)
            {
                case Belneren.Web.iButtonID.Query:
                    #region set df
                    Belneren.Web.DataAccess.BaseDataProvider LSql = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                    DataView view;
                    view = LSql.GetDataView(this.SqlStr);
                    // An empty result shows the no-data message and binds a null source, which
                    // clears any rows from an earlier query.
                    if (view.Count == 0)
                    {
                        btn.MsgBox(Belneren.Web.Utility.iMessage.GetString("No_Data_Found"));
                        Grid1.DataSource = null;
                        Grid1.DataBind();
                    }
                    else
                    {
                        // Each new query restarts at page 0, because the previous index may be
                        // past the end of the new result.
                        Grid1.CurrentPageIndex = 0;
                        Grid1.DataSource = view;
                        Grid1.DataBind();
                    }
                    LSql.Disconnect();
                    #endregion df

                    break;

                case Belneren.Web.iButtonID.ConfirmDel:
                    // The toolbar receives the grid and the current SQL and carries out the
                    // deletion itself.
                    btn.DeleteAction(Grid1, this.SqlStr);
                    break;

            }
        }
        //End Toolbar's Button事件程序
    }
}
