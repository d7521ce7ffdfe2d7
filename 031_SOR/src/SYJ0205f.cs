/*
 * Edit form for one matid record. The toolbar binds its fields inside Panel1, and two editable
 * grids below hold the record's materialcol colours and materialspec specs, each in its own
 * UpdatePanel. On the first load, unless the npg query value is "newload", the toolbar queries the
 * record, the quo code is replaced by its display name, and both grids are bound by matid. Toolbar
 * clicks, the delete buttons and the requery buttons all rebind the grids from the database after
 * they act. On every request the picture area shows either the image named in picsrc or the
 * no-picture text.
 */
using System;
using System.Data;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.Utility;
using Belneren.Web.Business;
using System.Web.UI;
using Belneren.Web;
using System.Data.SqlClient;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Belneren.Web.UI.WebControls;

namespace SOR
{
	public class SYJ0205f : System.Web.UI.Page
	{
		protected Belneren.Web.Business.sMasterFormToolBar btn;
		protected System.Web.UI.HtmlControls.HtmlForm Form1;
		protected System.Web.UI.ScriptManager ScriptManager1;
        protected Belneren.Web.UI.WebControls.iPanel Panel1;

        protected iHtmlInputHidden compid;
        protected Belneren.Web.UI.WebControls.iTextBox matid;
        protected Belneren.Web.UI.WebControls.iTextBox matname;

        protected System.Web.UI.WebControls.Image img;
		protected System.Web.UI.HtmlControls.HtmlTable nopic; //无图片时的文字
		protected Belneren.Web.UI.WebControls.iDropDownInput codequo; //报价单位
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric safeqty; //安全存量
        protected Belneren.Web.UI.WebControls.iTextBox memo; //备注

        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden codebsi; //基本单位

        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden picsrc; //图片上传成功后返回的值
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden newload; //加载的种类:新增及单变更时


		protected Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;//存放Grid隐藏内容的容器
		protected Belneren.Web.UI.WebControls.iTextBox g_compid;//以下为grid中编辑的字段
		protected Belneren.Web.UI.WebControls.iTextBox g_matid;

		protected Belneren.Web.UI.WebControls.iDropDownInput codecol; //色彩
		protected Belneren.Web.UI.WebControls.iDropDownInput spec; //规格标记

		protected Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;//当要刷新父窗口(或上一窗口)时设此容器Visible为True
		protected System.Web.UI.WebControls.TextBox execStr; //原用于执行SQL语句,删除已不再执行它
		protected System.Web.UI.WebControls.Button btnDelCol; //用于颜色删除按钮事件
		protected System.Web.UI.WebControls.Button btnDelSpec;//用于规格删除按钮事件
		protected System.Web.UI.WebControls.Button btnColQuery;//用于重新查询按钮事件
		protected System.Web.UI.WebControls.Button btnSpecQuery;//用于重新查询按钮事件

		protected System.Web.UI.HtmlControls.HtmlTable buttontable;
		protected System.Web.UI.HtmlControls.HtmlTableRow tabpagebar;
        protected System.Web.UI.HtmlControls.HtmlTableCell colGridTD;
		protected System.Web.UI.HtmlControls.HtmlTableRow colGrid;
		protected System.Web.UI.UpdatePanel UpdatePanel1;
        protected Belneren.Web.UI.WebControls.iEditGridView colGridView;
		
		protected System.Web.UI.HtmlControls.HtmlTableRow specGrid;
		protected System.Web.UI.UpdatePanel UpdatePanel2;
        protected Belneren.Web.UI.WebControls.iEditGridView specGridView;

		private static string EscapeSql(string value)
		{
			return value == null ? null : value.Replace("'", "''");
		}

		protected void Page_Load(object sender, System.EventArgs e)
		{
			// This runs on every request, so the "edit" value set after a toolbar click lasts only
			// until the next load copies the query-string value back in.
			newload.iValue = Request.QueryString["npg"];  //加载的种类:新增及单变更时

			//指定绑定工具条的容器
			btn.DataContainer = this.Panel1;
			btn.IsDisplay = false;

			//设置权限
			AccessRight.SetUserRight(this.btn);

			//设置两个gridview的边框颜色
			specGridView.Attributes["bordercolor"]="#666666";
			colGridView.Attributes["bordercolor"]="#666666";
			
			// Opened on every request but used only for the quo lookup below; it is disconnected
			// and disposed at the end of Page_Load.
			BaseDataProvider bdp=DbSelector.GetDbClass();
			
			if (!Page.IsPostBack)
			{   
				this.btn.DataSchema="SYJ0205f";

				// This is the same codebsi value that the material list SYJ0205g filters on.
				codebsi.iValue="s";//基本特性为销售
				
                compid.iValue = Business.Compid; 
                																
				//判断是否为单张变更调值,此值非"newload"时为查询后调值
				if (Request.QueryString["npg"] != "newload")
				{
					// Must come before the lookup and grid binding below, which read
					// codequo.iValue and matid.Text.
					this.btn.QueryAction();

                    string sStr = "";
                    // Fetches the display name for the quo code from apcodeb; when no row is
                    // found, codequo.Text is left as it was.
                    sStr = "select othername from apcodeb where otherid='quo' and code='" + EscapeSql(codequo.iValue) + "'";
                    object val = bdp.ExecuteScalar(sStr);
                    if (val != null)
                    {
                        sStr = "";
                        codequo.Text = (string)val;
                    }

					bindCol(matid.Text); //要绑定颜色gridview数据
					bindSpec(matid.Text); //要绑定规格数据
				}
			}//if ( !Page.IsPostBack )
            // Checked on every request so the display stays right after postbacks, and only one of
            // img and nopic is shown; for example, picsrc "a.jpg" gives ../updimg/a.jpg.
            if (picsrc.iValue != "")
            {
                //品名图片
                img.ImageUrl = "../updimg/" + picsrc.iValue;
                img.Style.Add("display", "block");
                nopic.Style.Add("display", "none");
            }
            else
            {
                img.Style.Add("display", "none");
                nopic.Style.Add("display", "block");
            }
            bdp.Disconnect(); bdp.Dispose();
		}

        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            // The grids are rebound after the toolbar action runs, using matid.Text as it stands
            // once the action is done.
            btn.BtnClick();
            newload.iValue = "edit"; //加载的种类:新增及单变更时

            bindCol(matid.Text); //要绑定颜色gridview数据
            bindSpec(matid.Text); //要绑定规格数据

            img.ImageUrl = "../updimg/" + picsrc.Value;
        }

        /// <summary>
        /// Loads the colour rows for matid in the current company, with names joined from apcodeb
        /// where otherid is 'col'. When there are none, one blank row is added so the grid still
        /// renders a row; that row is tagged RowState.Add, tinted and hidden. The grid is tied to
        /// UpdatePanel1 and its script registered only after binding.
        /// </summary>
        protected void bindCol(string matid)
        {
            BaseDataProvider cp = DbSelector.GetDbClass();
            string sqlStr = " select s.*,ap.othername as colname from materialcol s left join apcodeb ap on s.codecol=ap.code and ap.otherid='col'";

            DataTable dtb=cp.GetDataTable(sqlStr+" where matid='"+ EscapeSql(matid) +"' and s.compid='"+ Business.Compid +"'");

            if (dtb.Rows.Count > 0)
            {
                this.colGridView.DataSource = dtb;
                this.colGridView.DataBind();
            }
            else
            {
                dtb.Rows.Add(dtb.NewRow());
                this.colGridView.DataSource = dtb;
                this.colGridView.DataBind();
                this.colGridView.Rows[0].Attributes["RowState"] = "RowState.Add";
                this.colGridView.Rows[0].Attributes["bgcolor"] = "LightGreen";
                this.colGridView.Rows[0].Attributes["style"] = "display:none;";
            }
            this.colGridView.iUpdatePanel = UpdatePanel1;
			this.colGridView.RegisterScript();
        }

        /// <summary>
        /// Same steps as bindCol, but for materialspec, with names from apcodeb where otherid is
        /// 'spec', and using UpdatePanel2.
        /// </summary>
        protected void bindSpec(string matid)
        {
            BaseDataProvider cp = DbSelector.GetDbClass();
            string sqlStr = " select s.*,ap.othername as specname from materialspec  s left join apcodeb ap on s.spec=ap.code and ap.otherid='spec'";

            DataTable dtb = cp.GetDataTable(sqlStr + " where matid='" + EscapeSql(matid) + "' and s.compid='" + Business.Compid + "'");

            if (dtb.Rows.Count > 0)
            {
                this.specGridView.DataSource = dtb;
                this.specGridView.DataBind();
            }
            else
            {
                dtb.Rows.Add(dtb.NewRow());
                this.specGridView.DataSource = dtb;
                this.specGridView.DataBind();
                this.specGridView.Rows[0].Attributes["RowState"] = "RowState.Add";
                this.specGridView.Rows[0].Attributes["bgcolor"] = "LightGreen";
                this.specGridView.Rows[0].Attributes["style"] = "display:none;";
            }
            this.specGridView.iUpdatePanel = UpdatePanel2;
            this.specGridView.RegisterScript();
        }

		//删除本物料在表 table 中、gridview 里标为删除的行(按 key 列的原值, 带参数)
		private void deleteMarked(iEditGridView grid, string table, string key)
		{
			BaseDataProcess cp=DbSelector.GetDbProcess();
			// Only rows in the Deleted state reach the database here; added and changed rows are
			// skipped.
			foreach(DataRow row in grid.GetDataTable().Rows)
			{
				if(row.RowState != DataRowState.Deleted) continue;
				// A deleted DataRow throws if its current values are read, so the key comes from
				// the Original version. For example, removing colour R1 of matid M01 deletes where
				// compid is the company, matid is M01 and codecol is R1.
				System.Collections.Specialized.NameValueCollection where = new System.Collections.Specialized.NameValueCollection();
				where["compid"] = Business.Compid; where["matid"] = matid.Text; where[key] = row[key, DataRowVersion.Original].ToString();
				cp.NV_Delete(where, table);
			}
		}

		/// <summary>
		/// Deletes first and then rebinds, so the grid reloads from the database without the
		/// removed rows.
		/// </summary>
		protected void btnDelCol_Click(object sender, System.EventArgs e)
		{
			//按下,按键值(带参数)删除gridview中标为删除的颜色后要重新绑定
			deleteMarked(colGridView, "materialcol", "codecol");
			bindCol(matid.Text); //绑定颜色gridview数据
		}

		protected void btnDelSpec_Click(object sender, System.EventArgs e)
		{
			//按下,按键值(带参数)删除gridview中标为删除的规格后要重新绑定
			deleteMarked(specGridView, "materialspec", "spec");
			bindSpec(matid.Text); //绑定规格gridview数据
		}

		/// <summary>
		/// Only rebinds; nothing is written to the database.
		/// </summary>
		protected void btnColQuery_Click(object sender, System.EventArgs e)
		{
			//点击"按钮",用于重新绑定数据(比如新增或编缉或删除后)
			bindCol(matid.Text); //绑定颜色gridview数据
		}

		protected void btnSpecQuery_Click(object sender, System.EventArgs e)
		{
			//点击"按钮",用于重新绑定数据(比如新增或编缉或删除后)
			bindSpec(matid.Text); //绑定规格gridview数据
		}	
	}
}
