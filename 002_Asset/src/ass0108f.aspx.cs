/*
 * Maintains the assclassm rows that belong to one classhid, shown in the editable Grid1 below the
 * master panel Panel1 that the btn toolbar works on. Page_Load sets the grid's captions, buttons
 * and client-side add/delete handlers, then calls BindGrid on every request, first load and
 * postback alike, so the grid is rebuilt before any event handler runs. Only the first load sets
 * the toolbar's schema and rights and, unless the query string npg is newload, runs
 * btn.QueryAction. QueryBtn_Click binds the grid again, and SqlValue doubles single quotes in
 * values spliced into SQL text.
 */
#region 頁首宣告

using System;
using System.Data;
using System.Web;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.UI;

using Belneren.Web;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
#endregion
namespace Asset
{
    /// <summary>
    /// 目的功能︰自動出租出借類別主-副類別維護作業(Master+Grids編輯模式)
    /// 程式檔名︰asset/PAGES/TRN/ass0108f.aspx
    /// </summary>
	public class ClassMasterEditPage : System.Web.UI.Page
	{
		#region 自行定義

		/// <summary>SQL字串存放</summary>
		private string SqlStr;
        #endregion

        #region 自動產生，異動時，請注意
        protected System.Web.UI.HtmlControls.HtmlForm Form1;

        protected Belneren.Web.Business.sMasterFormToolBar btn;
        protected System.Web.UI.ScriptManager ScriptManager1;
        protected Belneren.Web.UI.WebControls.iPanel Panel1;
		protected Belneren.Web.UI.WebControls.iTextBox classhid;
		protected Belneren.Web.UI.WebControls.iTextBox classhname;
		protected Belneren.Web.UI.WebControls.iPanel iEditGridView_HiddenPanel;
		protected Belneren.Web.UI.WebControls.iTextBox classhid_GridViewEdit;
		protected Belneren.Web.UI.WebControls.iTextBox classmid_GridViewEdit;
		protected Belneren.Web.UI.WebControls.iTextBox classmname_GridViewEdit;
		protected Belneren.Web.UI.WebControls.iPanel iEditGridView_ParentRequest;
		protected Belneren.Web.UI.WebControls.iTextBox classhid_ParentKey;
		protected System.Web.UI.UpdatePanel iEditGridView_UpdatePanel1;
		protected Belneren.Web.UI.WebControls.iEditGridView Grid1;
		protected System.Web.UI.WebControls.Button QueryBtn;
		#endregion
		#region Page_Load事件
		/// <summary>
		/// Page_Load事件
		/// </summary>
		/// <param name="sender">事件發出者</param>
		/// <param name="e">事件參數</param>
		protected void Page_Load(object sender, System.EventArgs e)
		{
			//使兩個Editor在RUNTIme時隱藏
			iEditGridView_HiddenPanel.Attributes["style"]="display:none";
			// The panels are hidden through the style attribute, so both are still rendered into
			// the markup; setting Visible to false would leave them out of the output entirely.
			iEditGridView_ParentRequest.Attributes["style"]="display:none";
			
			//設定欄位標題(注意，因為VS編譯器自動偵測系統不會偵測到GridView欄位的變更，故此處有所增加)(學員要自行修改以下的第1、欄位數目，與第2、欄位名稱)
			Grid1.Columns[0].HeaderText=iMessage.GetString("btn_Del");
	        
			//gridview彩之底色
			Grid1.Attributes["bordercolor"]="#666666";
			
			//始設定ButtonItemLayOut
			Grid1.ButtonItemLayOut.AllowAddNew=true;//允許新增
			// Button captions come from iMessage resource keys; the delete caption uses the same
			// btn_Del key as the header of column 0.
			Grid1.ButtonItemLayOut.AddButtonText=iMessage.GetString("btn_New");
			Grid1.ButtonItemLayOut.AllowDelete=true;//允許刪除
			Grid1.ButtonItemLayOut.DelButtonText=iMessage.GetString("btn_Del");//必隨設定
			//end設定ButtonItemLayOut

			//start設定新增、刪除的Scripte event(客戶端程式)
			Grid1.ScriptEvents.AddNewRowHandler="iEditGridView_AddNewRow()";
			// These are JavaScript call strings sent to the client, so functions with these names
			// have to be defined in the page's script for the add and delete buttons to work.
			Grid1.ScriptEvents.DeleteRowHandler="iEditGridView_DeleteRow()";
			//end設定新增、刪除的Scripte event
            
			//設置資料容器
			btn.DataContainer=Panel1;

            //start 繫結GridView並作初始化的工作
            BindGrid();
            //end 繫結GridView並作初始化的工作
            
			#region 第一次讀取網頁

			if (!this.IsPostBack)
			{
				//資料表名
				btn.DataSchema="ass0108f"; 

				//設定使用者工具列權限
				AccessRight.SetUserRight(btn);
                
				#region QUERY要撈Master的語法寫在btn_ToolBarClick裏，如果有要load的組件要在這裡寫

				//查詢模式才需要執行的動作
				if(Request.QueryString["npg"]!="newload")
				{
					// With npg=newload the master form is not queried, but BindGrid above has
					// already run for this request.
					btn.QueryAction();
				}//QueryString["npg"] = "newload"
				#endregion

				#endregion
			}//if(!this.IsPostBack)
		}//Page_Load
		/// <summary>
		/// Reads the assclassm rows for the classhid found in the request and binds them to Grid1.
		/// When none are found, one blank row is bound instead, so the grid still has a row to
		/// render. It also attaches the update panel and registers the grid's script on every call,
		/// and releases the provider and view at the end.
		/// </summary>
		private void BindGrid()
		{

			#region IO自行定義,學員可自行修改
			SqlStr=" select assclassm.*  ";//start宣告
			SqlStr+=" from assclassm";//start宣告
            
			// If Request["classhid"] is null, SqlValue returns null and string concatenation
			// treats that as empty, so the filter added next becomes classhid='' rather than
			// throwing.
			SqlStr=SqlStr??"";//學員不用修改
			
			//注意這下面這一行,加入工具條件(如grid1_pagechange時又要create sql時)
			SqlStr=SqlStr+" where assclassm.classhid='"+SqlValue(Request["classhid"])+"'";
			#endregion
			
			BaseDataProvider MyData=DbSelector.GetDbClass();
			
			DataView MyDataView=MyData.GetDataView(SqlStr);
			// An empty view would bind no rows, so the else branch builds a table with the view's
			// columns and adds one blank row to it.
			if(MyDataView.Count >0)//表示有資料
			{
				Grid1.DataSource=MyDataView;
				Grid1.DataBind();
			}//有資料
			else
			{
				DataTable NewTable=MyDataView.ToTable();
				// Since the table was empty, the added row becomes Rows[0] after DataBind, which
				// is why the attributes below target index 0.
				NewTable.Rows.Add(NewTable.NewRow());
				Grid1.DataSource=NewTable;
				Grid1.DataBind();
				//-------關鍵，設定無任何資料時，GridView的state*ADD,同時隱藏，且不干擾user的初始資料被update-----------
				Grid1.Rows[0].Attributes["RowState"]="RowState.Add";
                Grid1.Rows[0].Attributes["bgColor"] = "lightgreen";
				
				Grid1.Rows[0].Attributes["style"]="display:none";
				
				NewTable.Dispose();
                
			}//沒有資料

			//**********注意************
			//以下這兩行程式碼是 iEditGridView專用的！！
			//start註冊iEditGridView的Update Panel
			Grid1.iUpdatePanel=iEditGridView_UpdatePanel1;

			//start註冊iEditGridView的Script程式
			Grid1.RegisterScript();

			
			MyData.Disconnect();
			MyData.Dispose();
			MyDataView.Dispose();
		}
		#endregion

        /// <summary>
        /// 將字串值中的單引號加倍，以便放入SQL字串常值
        /// </summary>
        /// <param name="value">欄位值</param>
        /// <returns>可放入SQL的字串</returns>
        private static string SqlValue(string value)
        {
            // Example: a'b becomes a''b; null is returned unchanged.
            return value == null ? null : value.Replace("'", "''");
        }

		#region 其他事件

		#region QueryBtn按下後的動作
		/// <summary>
		/// 按下QueryBtn後的動作
		/// </summary>
		/// <param name="sender">事件之發出者</param>
		/// <param name="e">事件參數</param>
		protected void QueryBtn_Click(object sender, System.EventArgs e)
		{
			// On this postback Page_Load has already called BindGrid, so the grid is queried and
			// bound a second time with the same classhid value.
			BindGrid();
		}
		#endregion


		#endregion    

	}//end class
}//end namespace
