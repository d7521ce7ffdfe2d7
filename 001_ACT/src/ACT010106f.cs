/*
 * Edits a course header and its detail rows from actcourseb on one page. The toolbar loads and
 * saves the header through Panel1, while the details sit in an editable grid inside an update
 * panel. Two hidden panels hold the edit-row fields and the parent-key fields. Page_Load
 * configures the grid on every request; on first load it binds the group list, presets the group,
 * runs the header query unless npg=newload, and binds the grid. BindGrid reads detail rows by the
 * courseid and compid in the query string, and QueryBtn_Click repeats that binding.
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

using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;

namespace ACT
{
    public partial class ACT010106f : System.Web.UI.Page
    {
        /// <summary>
        /// Holds the detail query that BindGrid builds and runs.
        /// </summary>
        private string SqlStr;

        protected global::Belneren.Web.Business.sMasterFormToolBar btn;
        protected global::System.Web.UI.ScriptManager ScriptManager1;
        protected global::Belneren.Web.UI.WebControls.iPanel Panel1;
        protected global::Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected global::Belneren.Web.UI.WebControls.iTextBox courseid;
        protected global::Belneren.Web.UI.WebControls.iTextBox name;
        protected global::Belneren.Web.UI.WebControls.iDropDownList groupid;
        protected global::Belneren.Web.UI.WebControls.iTextBox shortname;
        protected global::Belneren.Web.UI.WebControls.iTextBox engname;
        protected global::Belneren.Web.UI.WebControls.iDropDownInput vscourseid;

        protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;
        protected global::Belneren.Web.UI.WebControls.iTextBox courseid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBox compid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBox coursebid_GridViewEdit;
        protected global::Belneren.Web.UI.WebControls.iTextBox name_GridViewEdit;

        protected global::Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;
        protected global::Belneren.Web.UI.WebControls.iTextBox compid_ParentKey;
        protected global::Belneren.Web.UI.WebControls.iTextBox courseid_ParentKey;

        protected System.Web.UI.UpdatePanel iEditGridView_UpdatePanel1;
        protected global::Belneren.Web.UI.WebControls.iEditGridView Grid1;
        protected System.Web.UI.WebControls.Button QueryBtn;

        protected void Page_Load(object sender, EventArgs e)
        {
            // 1.固定请求数据栏为隐藏状态
            iEditGridView_HiddenPanel.Attributes["style"] = "display:none";
            // Both panels are hidden on every request, postbacks included; their text boxes carry
            // grid edit and parent-key values rather than visible input.
            iEditGridView_ParentRequest.Attributes["style"] = "display:none";

            // Column 0 takes its caption from the message table, so the grid needs at least one
            // declared column before this runs.
            Grid1.Columns[0].HeaderText = iMessage.GetString("btn_Del");
            Grid1.Attributes["bordercolor"] = "#666666";

            // 3.让表格对象完成添加记录行按钮和删除记录功能
            Grid1.ButtonItemLayOut.AllowAddNew = true;
            // The add and delete buttons and their captions are configured again on every request,
            // before the first-load branch.
            Grid1.ButtonItemLayOut.AddButtonText = iMessage.GetString("btn_New");
            Grid1.ButtonItemLayOut.AllowDelete = true;
            Grid1.ButtonItemLayOut.DelButtonText = iMessage.GetString("btn_Del");

            // 4.设置脚本事件响应处理函数
            Grid1.ScriptEvents.AddNewRowHandler = "iEditGridView_AddNewRow()";
            // The grid calls these client-side functions by name when a row is added or deleted,
            // so the page script must define both.
            Grid1.ScriptEvents.DeleteRowHandler = "iEditGridView_DeleteRow()";
            // 2.设置数据框架对象
            this.btn.DataContainer = Panel1;
            // The data container is assigned before this branch, so the toolbar has it on
            // postbacks as well as on first load.
            if (!this.Page.IsPostBack)
            {
                this.btn.DataSchema = "ACT010106f";

                compid.iValue = Business.Compid;

                string GroupidSql = "select name,groupid from actgroup";
                groupid.DataBind(GroupidSql, false);

                // 初始化
                BaseDataProvider BDP = DbSelector.GetDbClass();
                // The scalar result, when not DBNull, becomes the preselected group; the cast
                // assumes a text result.
                string AutoGroupidSql = "select substring('',1,1)";
                object O = BDP.ExecuteScalar(AutoGroupidSql);
                if (!(O is DBNull))
                {
                    groupid.iValue = (string)O;
                }
                O = null;
                // The provider is released before the later queries, and each of those opens its
                // own provider.
                BDP.Dispose();

                vscourseid.DataSchema = "ACT010106f";
                vscourseid.FieldID = "vscourseid";

                // With npg=newload the header query and the name lookup are both skipped, but the
                // grid is still bound below.
                if (Request.QueryString["npg"] != "newload")
                {
                    this.btn.QueryAction();

                    // 查询表名称，并赋值
                    if (vscourseid.iValue != "")
                    {
                        // Runs only when vscourseid already holds a value. Its display text is
                        // replaced by the matching course name from actcourseh; Convert.ToString
                        // turns a null or DBNull result into an empty string.
                        BaseDataProvider BDP1 = DbSelector.GetDbClass();
                        string SQL = "select name from actcourseh where courseid='" + SqlText(vscourseid.iValue) + "'";
                        vscourseid.Text = Convert.ToString(BDP1.ExecuteScalar(SQL));
                        BDP1.Disconnect();                        
                    }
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
            // Details are keyed by the request's query string, not by the form fields, so the grid
            // follows the record the page was opened with; a missing key becomes an empty string
            // through SqlText.
            SqlStr = " select actcourseb.*  ";
            SqlStr += " from actcourseb";
            SqlStr += " where actcourseb.courseid='"+SqlText(Request.QueryString["courseid"])+"' and actcourseb.compid='"+SqlText(Request.QueryString["compid"])+"'";

            BaseDataProvider BaseDP = DbSelector.GetDbClass();
            DataView Dv = BaseDP.GetDataView(SqlStr);
            // When rows exist, the view is bound directly.
            if (Dv.Count > 0)
            {
                Grid1.DataSource = Dv;
                Grid1.DataBind();
            }
            else
            {
                // With no rows, one blank row is added so the grid still renders a row. That row
                // is tagged as an add row, tinted and hidden with display:none. Rows[0] exists
                // only because of this added row.
                DataTable Dt = Dv.ToTable();
                Dt.Rows.Add(Dt.NewRow());
                Grid1.DataSource = Dt;
                Grid1.DataBind();
                Grid1.Rows[0].Attributes["RowState"] = "RowState.Add";
                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
                Grid1.Rows[0].Attributes["style"] = "display:none";
                Dt.Dispose();
            }
            // The update panel and script registration are applied after either branch, so they
            // happen whether or not data was found.
            Grid1.iUpdatePanel = iEditGridView_UpdatePanel1;
            Grid1.RegisterScript();
        
            // Provider and view are released only after the grid has bound and registered its
            // script.
            BaseDP.Disconnect();
            BaseDP.Dispose();
            Dv.Dispose();
        }

        protected void QueryBtn_Click(object sender, EventArgs e)
        {
            // Rebinds from the query string, so edits to the courseid field on the form do not
            // change which detail rows appear.
            BindGrid();
        }

    }
}
