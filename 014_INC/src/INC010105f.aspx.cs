/*
 * Maintains one record through the form toolbar btn, with Panel1 as the container of its fields.
 * On first load it applies user rights, sets company and type (fixed to "re") in hidden fields,
 * and fills the option lists from apcodeb. Unless the query string npg is "newload", it then asks
 * the toolbar to load the record and looks up the course name to show in courseid. On a toolbar
 * click, a save in add mode first counts incoreset rows with the same hid, type and company, and
 * stops with a message if any exist. Otherwise, and for every other button, control passes to
 * btn.BtnClick.
 */
using System;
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
    public partial class INC010105f : System.Web.UI.Page
    {
        protected void Page_Load(object sender, System.EventArgs e)
        {
            // This runs on every request, postbacks included, so the toolbar always has Panel1 as
            // the container of the fields it reads and writes.
            btn.DataContainer = Panel1;
            btn.IsDisplay = false;              //不執行view data

            if (!Page.IsPostBack)	//第一次開啟此畫面時,執行一次
            {
                btn.DataSchema = "INC010105f";
                Belneren.Web.Business.AccessRight.SetUserRight(btn);
                compid.iValue = Belneren.Web.Business.Business.Compid;
                // The value "re" is the same type that the duplicate check in btn_ToolBarClick
                // filters on.
                type.iValue = "re";

                //識別碼
                string SqlIas = "select othername,code from apcodeb where otherid='IAS'";
                codeias.DataBind(SqlIas, "");

                //課別編號
                courseid.DataSchema = "INC010105f";
                courseid.FieldID = "courseid";

                //資料來源
                string SqlIty = "select othername,code from apcodeb where otherid='ity'";
                codeity.DataBind(SqlIty, false, Belneren.Web.iItemType.ItemIsString, "0");

                //是否列在審計與主管總覽表
                string SqlCdit = "select othername,code from apcodeb where otherid='acd'";
                cdit.DataBind(SqlCdit, "");

                // When npg equals "newload", both QueryAction and the course-name lookup are
                // skipped. A missing parameter gives null, which is not equal to "newload", so
                // loading runs in that case.
                if (Request.QueryString["npg"] != "newload")
                {
                    btn.QueryAction();
                    Belneren.Web.DataAccess.BaseDataProvider lSql = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                    string SelStr = "select name from actcourseh where courseid='" + SqlEscape(courseid.iValue) + "'";
                    SelStr = SelStr + " and compid='" + Belneren.Web.Business.Business.Compid + "'";
                    object obj = lSql.ExecuteScalar(SelStr);
                    // Only a DBNull result is skipped. Any other value, including a null
                    // reference, goes through Convert.ToString, which returns an empty string for
                    // null.
                    if (!(obj is System.DBNull))
                    {
                        courseid.Text = Convert.ToString(obj);
                    }
                    lSql.Disconnect(); lSql.Dispose();
                }

            }//第一次開啟此畫面時,執行一次						    
        }

        /// <summary>
        /// Doubles every single quote so the value can sit inside a quoted SQL literal, so ab'c
        /// becomes ab''c. A null value comes back as null.
        /// </summary>
        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            #region 檢查重複性

            // Only a save in add mode is checked. A save in edit mode goes straight to BtnClick.
            if (btn.PgMode == Belneren.Web.PageMode.Add && btn.ButtonID == Belneren.Web.iButtonID.Save)
            {
                string LSqlStr = "";
                Belneren.Web.DataAccess.BaseDataProvider lSql = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                LSqlStr = "select count(*) from incoreset";
                LSqlStr = LSqlStr + " where hid='" + SqlEscape(hid.iValue) + "' and type='re'";
                LSqlStr = LSqlStr + " and compid='" + SqlEscape(compid.iValue) + "'";
                // A count above 0 means this hid already exists for type "re" in the company. The
                // message is shown and the return skips BtnClick, so nothing is saved.
                if (Convert.ToInt16(lSql.ExecuteScalar(LSqlStr)) > 0)
                {
                    btn.MsgBox("紀錄已經存在", Belneren.Web.PageMode.NoSet);
                    return;
                }
            }
            #endregion 檢查重複性


            btn.BtnClick();
        }
    }
}
