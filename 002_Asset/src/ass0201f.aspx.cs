/*
 * Edits one record of schema ass0201f through the btn toolbar over Panel1, with the toolbar's
 * default buttons hidden. On first load it fills defaults: the company id, today's date, an auto
 * number drawn with Hid AR, two drop-down lists from apcodeb, the department of the current
 * meansid, and preset taxrate and scredit values. Unless npg is newload, it then runs
 * btn.QueryAction and swaps the department and means keys for display names. btn_ToolBarClick
 * draws a fresh number just before an Add-mode save, and meansid_OnSelectedChange refills the
 * department whenever the means changes.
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
    /// 目的功能︰增資資料維護作業(異動  )
    /// 程式檔名︰ASS/PAGES/TRN/ass0201f
    /// </summary>
    public class AssetRecordEditPage : System.Web.UI.Page
    {
        #region 自動產生，異動時，請注意
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected Belneren.Web.Business.sMasterFormToolBar btn; 
		protected Belneren.Web.UI.WebControls.iPanel Panel1;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden isimprove;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden courseidc;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden courseidd;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden credit;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden scredit;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden ncredit;
		protected Belneren.Web.UI.WebControls.iSelectDate ddate;
		protected Belneren.Web.UI.WebControls.iTextBox hid;
		protected Belneren.Web.UI.WebControls.iDropDownList codeasr;
		protected Belneren.Web.UI.WebControls.iDropDownInput meansid;
		protected Belneren.Web.UI.WebControls.iDropDownInput deptid;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric amount;
		protected Belneren.Web.UI.WebControls.iDropDownList codetx;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric taxrate;
		protected Belneren.Web.UI.WebControls.iTextBoxNumeric taxvalue;
		protected Belneren.Web.UI.WebControls.iTextBox memo; 
		#endregion

        /// <summary>
        /// 將字串值中的單引號加倍，以便放入SQL字串常值
        /// </summary>
        /// <param name="value">欄位值</param>
        /// <returns>可放入SQL的字串</returns>
        private static string SqlValue(string value)
        {
            // Example: a'b becomes a''b; null stays null, which string concatenation later renders
            // as empty.
            return value == null ? null : value.Replace("'", "''");
        }

		#region Page_Load事件
		/// <summary>
		/// Page_Load事件
		/// </summary>
		/// <param name="sender">事件發出者</param>
		/// <param name="e">事件參數</param>
		protected void Page_Load(object sender, System.EventArgs e)
		{
			//設置資料容器
			btn.DataContainer=Panel1;
			//設定工具列預設按鈕
			btn.IsDisplay=false;


            #region 第一次讀取網頁

            // Postbacks skip all of these defaults, so values the user has changed are not reset.
            if (!this.IsPostBack)
            {
                //資料表名
                btn.DataSchema = "ass0201f";

                //設定使用者工具列權限
                AccessRight.SetUserRight(btn);
                

                // compid is a hidden input, so the company id is posted with the form; it also
                // feeds the two assmeans lookups below.
                compid.iValue = Belneren.Web.Business.Business.Compid;

                //* start 注意一些無法於 aspx裡設定的資料進行繫結工作
                //* 繫結後才做帶值的工作

                //1.由於畫面的日期格式有可能被 "使用者偏好"的設定  轉成所設定的格式，
                //故只能以當地的日期 iDateFunctions.RegionTime.CN_Region，永遠不會被轉換
                ddate.iValue = iDateFunctions.Today();//製單日期

                //新增時自動取號
                iAutoID aid = new iAutoID();

                // Hid AR, the program id and the form date are the inputs to numbering. The number
                // obtained here is only shown on the form; btn_ToolBarClick draws another one when
                // an Add is saved.
                aid.Hid = "AR";
                aid.Pgid = btn.ProgramID;
                aid.inDate = ddate.iValue;
                hid.iValue = iAutoID.GetAutoID(aid).AutoID;



                //2.下拉選單
                string code = "select othername,code from apcodeb where otherid = 'ASR'";
                // The list is filled at runtime from the SQL text passed in, using the apcodeb
                // rows whose otherid is ASR.
                codeasr.DataBind(code, false, iItemType.ItemIsString, "0");
                meansid.DataSchema = "ass0201f";
                meansid.FieldID = "meansid";
                deptid.DataSchema = "ass0201f";
                deptid.FieldID = "deptid";
                // This lookup runs before btn.QueryAction, so it reads meansid and compid as they
                // stand before any queried values are pasted in.
                string sql = "select deptid from assmeans where meansid='" + SqlValue(meansid.iValue) + "' and compid = '" + SqlValue(compid.iValue) + "'";
                BaseDataProvider dc = DbSelector.GetDbClass();
                object valueobj = dc.ExecuteScalar(sql);
                // A DBNull scalar leaves deptid untouched; any other result is cast to string, so
                // the column has to come back as text.
                if (!(valueobj is System.DBNull))
                {
                    deptid.iValue = (string)valueobj;
                }
                valueobj = null;
                dc.Dispose();
                string sql1 = "select othername,code from apcodeb where otherid = 'tx'";
                codetx.DataBind(sql1, false, iItemType.ItemIsString, "0");

                //3.帶預設值 (為了保證不讓user改值而應用readonly=true欄位)
                taxrate.iValue = "0.05";
                // Both presets are strings, the form the iValue properties take: taxrate starts at
                // 0.05 and scredit at 0.
                scredit.iValue = "0";

                //查詢模式才需要執行的動作
                if (Request.QueryString["npg"] != "newload")
                {
                    //1.貼上帶進來的值
                    btn.QueryAction();

                    //2.根據主鍵查詢回所需的值
                    #region 預設顯示名稱 部門
                    BaseDataProvider dc2 = DbSelector.GetDbClass();
                    // This runs after QueryAction, so deptid holds the key that call loaded; only
                    // the control's Text is replaced by the dept name, while iValue keeps the id.
                    string sql2 = "select dept.name from dept  where deptid='" + SqlValue(deptid.iValue) + "'";
                    object deptnameobj = dc2.ExecuteScalar(sql2);
                    // object.Equals(x, null) is true only for a null reference, so a missing row
                    // is skipped, but a DBNull result would pass and show as an empty string.
                    if (!object.Equals(deptnameobj, null))
                    {
                        deptid.Text = deptnameobj.ToString();
                    }
                    dc2.Disconnect();
                    #endregion

                    #region 預設顯示名稱 設備編號
                    BaseDataProvider dc3 = DbSelector.GetDbClass();
                    // The display text joins meansname with the matching ASC othername in
                    // parentheses. Because coalesce turns a missing match into an empty string, a
                    // meansname of Lathe with no code match shows Lathe().
                    string sql3 = "select meansname || '(' || coalesce(U.othername,'') || ')' as meansname,meansid from assmeans left join apcodeb U on U.code=assmeans.codeasc and U.otherid='ASC' where assmeans.meansid='" + SqlValue(meansid.iValue) + "' and assmeans.compid='" + SqlValue(compid.iValue) + "'";
                    object meansnameobj = dc3.ExecuteScalar(sql3);
                    if (!object.Equals(meansnameobj, null))
                    {
                        meansid.Text = meansnameobj.ToString();
                    }
                    dc3.Disconnect();
                    #endregion



                }//QueryString["npg"] = "newload"
            }//if(!this.IsPostBack)
			
            #endregion

		}//Page_Load
		#endregion

		#region  主檔工具列事件
		/// <summary>
		/// 主檔工具列事件
		/// </summary>
		/// <param name="sender">事件發出者(學員一定要自行修改)</param>
		/// <param name="e">事件參數</param>
		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			#region 是否為手動自動編號
			//如果是新增按鈕的按下，則進行取號
			if(btn.PgMode==PageMode.Add && btn.ButtonID ==iButtonID.Save)
			{			
				//新增時自動取號
				iAutoID aid = new iAutoID();
				
				// The same inputs as on first load are read again, so the number is drawn for the
				// date on the form at save time.
				aid.Hid = "AR";
				aid.Pgid= btn.ProgramID;
				aid.inDate = ddate.iValue;                
                
				// The new number replaces the one shown since Page_Load and is in hid before
				// btn.BtnClick runs; the same aid is then passed back through UpddateHid.
				hid.iValue = iAutoID.GetAutoID(aid).AutoID;  
                
                //*回填取號資料
                iAutoID.UpddateHid(aid);
			}
			#endregion

			// Every button, including the save, ends here, after the numbering step.
			btn.BtnClick();
		}//end btn_ToolBarClick

		#endregion

        //鍵入設備編號自動帶出歸屬部門
        protected void meansid_OnSelectedChange(object sender, EventArgs e)
        {
            string sql = "";
            BaseDataProvider dc = DbSelector.GetDbClass();
            // The left join still returns the assmeans deptid when no dept row matches; in that
            // case name is DBNull, and its ToString gives an empty string.
            sql = "select assmeans.deptid,dept.name from assmeans left join dept on dept.deptid=assmeans.deptid where assmeans.meansid='" + SqlValue(this.meansid.iValue) + "' and assmeans.compid = '" + SqlValue(Belneren.Web.Business.Business.Compid) + "'";
            IDataReader ir = dc.GetDataReader(sql);
            // Only the first row is read. If no means matches, deptid keeps both its previous
            // value and its Text.
            if (ir.Read())
            {
                this.deptid.iValue = ir["deptid"].ToString();
                this.deptid.Text = ir["name"].ToString();
            }
            ir.Close();
            dc.Disconnect();
        }//meansid_OnSelectedChange
        
    }//end class
}//end namespace
