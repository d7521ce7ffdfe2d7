/*
 * Enters an accounting voucher: a header in Panel1 and its detail lines from actprocessb in an
 * editable grid. First load sets the company, today's date, a provisional voucher number, the
 * lookup lists, zero credit and debit values and the isprotr flag. It then loads the header unless
 * npg=newload and binds the detail grid. BindGrid reads detail lines by the compid and hid in the
 * query string. On Save in add mode, a fresh number is drawn and recorded before the toolbar
 * saves.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

using Belneren.Web;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace ACT
{
    public partial class ACT0202f : System.Web.UI.Page
    {
        /// <summary>
        /// Holds the detail query that BindGrid builds and runs.
        /// </summary>
        private string SqlStr;
        protected global::Belneren.Web.Business.sMasterFormToolBar btn;
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::Belneren.Web.UI.WebControls.iPanel Panel1;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden updid;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden updtime;
        /// <summary>
        /// Receives '1' or '0' from the actpa check in Page_Load.
        /// </summary>
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden isprotr;
        protected global::Belneren.Web.UI.WebControls.iSelectDate ddate;
        protected global::Belneren.Web.UI.WebControls.iTextBox hid;
        protected global::Belneren.Web.UI.WebControls.iDropDownList codeacc;
        protected global::Belneren.Web.UI.WebControls.iDropDownList empid;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric crval;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric deval;
        protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;
        protected global::Belneren.Web.UI.WebControls.iTextBox compid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric porder_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBox hid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iDropDownInput courseid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iDropDownList coursebid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iDropDownInput deptid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBoxDate ddate_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBox promemo_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric crval_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric deval_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBox yymm_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBoxNumeric bodyno_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBox custid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;
        protected global::Belneren.Web.UI.WebControls.iTextBox compid_ParentKey;
        protected global::Belneren.Web.UI.WebControls.iTextBox ddate_ParentKey;
        protected global::Belneren.Web.UI.WebControls.iTextBox hid_ParentKey;

        protected System.Web.UI.UpdatePanel iEditGridView_UpdatePanel1;
        protected global::Belneren.Web.UI.WebControls.iEditGridView Grid1;
        protected System.Web.UI.WebControls.Button QueryBtn;

        protected void Page_Load(object sender, EventArgs e)
        {
            // 1.固定请求数据栏为隐藏状态
            iEditGridView_HiddenPanel.Attributes["style"] = "display:none";
            // Both panels are hidden on every request; their text boxes carry grid edit and
            // parent-key values rather than visible input.
            iEditGridView_ParentRequest.Attributes["style"] = "display:none";

            Grid1.Columns[0].HeaderText = iMessage.GetString("btn_Del");
            Grid1.Attributes["bordercolor"] = "#666666";

            // 3.让表格对象完成添加记录行按钮和删除记录功能
            Grid1.ButtonItemLayOut.AllowAddNew = true;
            // The add and delete buttons are configured again on every request, before the
            // first-load branch.
            Grid1.ButtonItemLayOut.AddButtonText = iMessage.GetString("btn_New");
            Grid1.ButtonItemLayOut.AllowDelete = true;
            Grid1.ButtonItemLayOut.DelButtonText = iMessage.GetString("btn_Del");

            // 4.设置脚本事件响应处理函数
            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()";
            // The grid calls these client functions by name, so the page script must define both.
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()";
            // 2.设置数据框架对象
            this.btn.DataContainer = Panel1;
            // The data container is set before this branch, so the toolbar has it on postbacks
            // too.
            if (!this.Page.IsPostBack)
            {
                this.btn.DataSchema = "ACT0202f";
                AccessRight.SetUserRight(this.btn);

                // 初始化
                compid.iValue = Business.Compid;
                // ddate must be set before the auto-ID request below, which passes it as inDate.
                ddate.iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);

                iAutoID AutoRecord = new iAutoID();
                AutoRecord.Hid = "TR";  
                AutoRecord.Pgid = this.btn.ProgramID;
                AutoRecord.inDate = ddate.iValue;

                // At load time the number is only read; UpddateHid is not called here, so the
                // counter is advanced only in btn_ToolBarClick on Save.
                hid.iValue = iAutoID.GetAutoID(AutoRecord).AutoID;

                string Coursebid_Sql = "select name,coursebid from actcourseb where compid='" + Business.Compid + "'";
                // Course-detail choices are limited to the current company's actcourseb rows and
                // bound as strings.
                coursebid_GridViewEdit.DataBind(Coursebid_Sql, true, iItemType.ItemIsString, "");

                string CodeaccSql = "select othername,code from apcodeb where otherid='acc'";
                codeacc.DataBind(CodeaccSql, false);

                string EmpidSql = "select uname,userid from apuser";
                empid.DataBind(EmpidSql, true);

                // The employee list defaults to the current Business.Userid.
                empid.iValue = Business.Userid;

                // Credit and debit start at 0 for a new voucher.
                crval.iValue = "0";
                deval.iValue = "0";

                BaseDataProvider BDP = DbSelector.GetDbClass();
                // CASE yields '1' only when the company's actpa.codeact is '01'. Any other code,
                // or no actpa row (the subquery is then null and the comparison is not true),
                // yields '0'.
                string SQL="select case when (select codeact from actpa where compid='"+compid.iValue+"')='01' then '1' else '0' end";
                object O = BDP.ExecuteScalar(SQL);
                // DBNull leaves isprotr unchanged; otherwise the result is cast to string.
                if (!(O is DBNull))
                {
                    isprotr.iValue = (string)O;
                }
                O = null;
                // The provider is released before the grid query opens its own.
                BDP.Dispose();

                // With npg=newload the header query is skipped, but BindGrid still runs
                // afterwards, so the grid renders either way.
                if (Request.QueryString["npg"] != "newload")
                {
                    this.btn.QueryAction();
                }

                // 执行完成查询操作，在呈现的页面中加载数据到Grid
                BindGrid();
            }
        }

        private static string SqlText(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        private void BindGrid()
        {
            // 查询明细表
            SqlStr = " select actprocessb.*  ,actcourseh.name as  actcourseh_name,actcourseb.name as  actcourseb_name,dept.name as  dept_name";
            // Course header, course detail and department names are joined in for display; left
            // joins keep lines that have no match, leaving those names null.
            SqlStr += " from actprocessb";
            SqlStr += "  Left Join actcourseh on actcourseh.courseid=actprocessb.courseid and actcourseh.compid=actprocessb.compid  Left Join actcourseb on actcourseb.coursebid=actprocessb.coursebid and actcourseb.compid=actprocessb.compid  Left Join dept on dept.deptid=actprocessb.deptid";
            // Lines are keyed by compid and hid from the query string, not by the form; a missing
            // key becomes an empty string through SqlText.
            SqlStr += " where actprocessb.compid='" + SqlText(Request.QueryString["compid"]) + "' and actprocessb.hid='" + SqlText(Request.QueryString["hid"])  + "'";


            BaseDataProvider BaseDP = DbSelector.GetDbClass();
            DataView Dv = BaseDP.GetDataView(SqlStr);
            if (Dv.Count > 0)
            {
                Grid1.DataSource = Dv;
                Grid1.DataBind();
            }
            else
            {
                // With no lines, one blank row is bound so the grid still renders a row. It is
                // tagged as an add row, tinted and hidden. Rows[0] exists only because of this
                // added row.
                DataTable Dt = Dv.ToTable();
                Dt.Rows.Add(Dt.NewRow());
                Grid1.DataSource = Dt;
                Grid1.DataBind();
                Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";
                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
                Grid1.Rows[0].Attributes["style"] = "display:none";
                Dt.Dispose();
            }
            // The update panel and script registration are applied after either branch.
            Grid1.iUpdatePanel = iEditGridView_UpdatePanel1;
            Grid1.RegisterScript();
        
            BaseDP.Disconnect();
            BaseDP.Dispose();
            Dv.Dispose();
        }

        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            // Rebinds from the query string; form edits do not change which voucher's lines
            // appear.
            BindGrid();
        }

        /// <summary>
        /// The number is drawn and recorded before BtnClick, so hid already holds the fresh number
        /// when the toolbar handles the save. Other buttons, and Save outside add mode, go straight
        /// to BtnClick.
        /// </summary>
        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // 新增存檔時取號並回填(同 ass0201f), 下一張憑證才拿到下一個號碼
            if (btn.PgMode == PageMode.Add && btn.ButtonID == iButtonID.Save)
            {
                iAutoID AutoRecord = new iAutoID();
                AutoRecord.Hid = "TR";
                AutoRecord.Pgid = this.btn.ProgramID;
                // Uses the date currently in the form, which may differ from the date used at load
                // if the user changed it.
                AutoRecord.inDate = ddate.iValue;
                hid.iValue = iAutoID.GetAutoID(AutoRecord).AutoID;
                iAutoID.UpddateHid(AutoRecord);
            }
            btn.BtnClick();
        }

    }
}
