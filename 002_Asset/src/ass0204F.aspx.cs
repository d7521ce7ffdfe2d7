/*
 * Edits one record of schema ass0204f through the btn toolbar over Panel1, with the toolbar's
 * default buttons hidden. On first load it sets today's date and an auto number drawn with Hid AT,
 * ties six drop-down inputs to schema fields, and preloads odeptid and ocodeasw from the assmeans
 * row of the current meansid. Unless npg is newload, it then runs btn.QueryAction and turns each
 * of the six coded inputs into readable text with one scalar query apiece. btn_ToolBarClick draws
 * a new number right before an Add-mode save, and SqlValue doubles single quotes in every spliced
 * value.
 */
#region 頁首宣告

using System;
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
    /// 目的功能︰次領用資料維護作業(異動  )
    /// 程式檔名︰ASS/PAGES/TRN/ass0204f
    /// </summary>
    public class MeansTransactionEditPage : System.Web.UI.Page
    {
        #region 自動產生，異動時，請注意
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected Belneren.Web.Business.sMasterFormToolBar btn; 
		protected Belneren.Web.UI.WebControls.iPanel Panel1;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden IHtmlInputHidden1;
		protected Belneren.Web.UI.WebControls.iSelectDate ddate;
		protected Belneren.Web.UI.WebControls.iTextBox hid;
		protected Belneren.Web.UI.WebControls.iDropDownInput empid;
		protected Belneren.Web.UI.WebControls.iDropDownInput meansid;
		protected Belneren.Web.UI.WebControls.iDropDownInput odeptid;
		protected Belneren.Web.UI.WebControls.iDropDownInput ddeptid;
		protected Belneren.Web.UI.WebControls.iDropDownInput ocodeasw;
		protected Belneren.Web.UI.WebControls.iDropDownInput dcodeasw;
		protected Belneren.Web.UI.WebControls.iTextBox memo;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden bodyno;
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

            // Postbacks skip all of these defaults, so edited values are not overwritten.
            if (!this.IsPostBack)
            {
                //資料表名
                btn.DataSchema = "ass0204f";

                //設定使用者工具列權限
                AccessRight.SetUserRight(btn);

                //* start 注意一些無法於 aspx裡設定的資料進行繫結工作
                //* 繫結後才做帶值的工作

                //由於畫面的日期格式有可能被 "使用者偏好"的設定  轉成所設定的格式，
                //故只能以當地的日期 iDateFunctions.RegionTime.CN_Region，永遠不會被轉換
                ddate.iValue = iDateFunctions.Today();//製單日期

                //新增時自動取號
                iAutoID aid = new iAutoID();

                // Hid AT, the program id and the form date feed the numbering. The number is only
                // shown here; the one actually saved is drawn in btn_ToolBarClick.
                aid.Hid = "AT";
                aid.Pgid = btn.ProgramID;
                aid.inDate = ddate.iValue;
                hid.iValue = iAutoID.GetAutoID(aid).AutoID;



                // Each drop-down input is tied in code to its own field of schema ass0204f; the o-
                // and d- pairs are separate fields, odeptid/ddeptid and ocodeasw/dcodeasw.
                empid.DataSchema = "ass0204f";
                empid.FieldID = "empid";

                meansid.DataSchema = "ass0204f";
                meansid.FieldID = "meansid";

                odeptid.DataSchema = "ass0204f";
                odeptid.FieldID = "odeptid";
                // This runs before btn.QueryAction, so meansid is read as it stands before any
                // queried values are pasted in.
                string sql = "select deptid from assmeans where meansid='" + SqlValue(meansid.iValue) + "'";
                BaseDataProvider dc = DbSelector.GetDbClass();
                object deptidobj = dc.ExecuteScalar(sql);
                // Only a non-null scalar is copied. It is cast to string, so the deptid column has
                // to come back as text.
                if (deptidobj != null)
                    odeptid.iValue = (string)deptidobj;
                deptidobj = null;
                dc.Dispose();
                
                ddeptid.DataSchema = "ass0204f";
                ddeptid.FieldID = "ddeptid";

                ocodeasw.DataSchema = "ass0204f";
                ocodeasw.FieldID = "ocodeasw";
                // The same pattern is used for codeasw, with its own provider instance, which is
                // disposed after the read.
                string sql1 = "select codeasw from assmeans where meansid='" + SqlValue(meansid.iValue) + "'";
                BaseDataProvider dc1 = DbSelector.GetDbClass();
                object codeaswobj = dc1.ExecuteScalar(sql1);
                if (codeaswobj != null)
                    ocodeasw.iValue = (string)codeaswobj;
                codeaswobj = null;
                dc1.Dispose();

                dcodeasw.DataSchema = "ass0204f";
                dcodeasw.FieldID = "dcodeasw";

                // compid is set after the two lookups above, which do not filter on it.
                compid.iValue = Belneren.Web.Business.Business.Compid;

                //查詢模式才需要執行的動作
                if (Request.QueryString["npg"] != "newload")
                {
                    //1.貼上帶進來的值
                    btn.QueryAction();

                    //2.根據主鍵查詢回所需的值
                    #region 預設顯示名稱 1.meansid
                    BaseDataProvider dc2 = DbSelector.GetDbClass();
                    // The codeasc='01' condition narrows the lookup, so a means with any other
                    // codeasc gets no name and keeps whatever Text it already had.
                    string sql2 = "select meansname from assmeans where meansid='" + SqlValue(meansid.iValue) + "' and codeasc='01'";
                    object meansnameobj = dc2.ExecuteScalar(sql2);
                    // object.Equals(x, null) is true only for a null reference, so a missing row
                    // leaves the Text unchanged, while a DBNull would show as an empty string.
                    if (!object.Equals(meansnameobj, null))
                    {
                        meansid.Text = meansnameobj.ToString();
                    }
                    dc2.Disconnect();
                    #endregion

                    #region 預設顯示名稱 2.empid
                    BaseDataProvider dc3 = DbSelector.GetDbClass();
                    // The employee's display name comes from apuser, matched on userid.
                    string sql3 = "select uname from apuser where userid='"+SqlValue(empid.iValue)+"'";
                    object unameobj = dc3.ExecuteScalar(sql3);
                    if (!object.Equals(unameobj, null))
                    {
                        empid.Text = unameobj.ToString();
                    }
                    dc3.Disconnect();
                    #endregion

                    #region 預設顯示名稱 3.odeptid
                    BaseDataProvider dc5 = DbSelector.GetDbClass();
                    // odeptid and ddeptid are both resolved against dept by deptid; if no row
                    // matches, the Text stays as it was.
                    string sql5 = "select name from dept where deptid='" + SqlValue(odeptid.iValue) + "'";
                    object onameobj = dc5.ExecuteScalar(sql5);
                    if (!object.Equals(onameobj, null))
                    {
                        odeptid.Text = onameobj.ToString();
                    }
                    dc5.Disconnect();
                    #endregion

                    #region 預設顯示名稱 4.ddeptid
                    BaseDataProvider dc6 = DbSelector.GetDbClass();
                    string sql6 = "select name from dept where deptid='" + SqlValue(ddeptid.iValue) + "'";
                    object dnameobj = dc6.ExecuteScalar(sql6);
                    if (!object.Equals(dnameobj, null))
                    {
                        ddeptid.Text = dnameobj.ToString();
                    }
                    dc6.Disconnect();
                    #endregion

                    #region 預設顯示名稱 5.ocodeasw
                    BaseDataProvider dc7 = DbSelector.GetDbClass();
                    // Both othername and code are selected, but a scalar read returns only the
                    // first column, so othername is what is shown.
                    string sql7 = "select othername,code from apcodeb where otherid = 'ASW' and code='" + SqlValue(ocodeasw.iValue) + "'";
                    object ocodeobj = dc7.ExecuteScalar(sql7);
                    if (!object.Equals(ocodeobj, null))
                    {
                        ocodeasw.Text = ocodeobj.ToString();
                    }
                    dc7.Disconnect();
                    #endregion

                    #region 預設顯示名稱 6.dcodeasw
                    BaseDataProvider dc8 = DbSelector.GetDbClass();
                    // Same lookup as for ocodeasw, keyed on dcodeasw's value.
                    string sql8 = "select othername,code from apcodeb where otherid = 'ASW' and code='" + SqlValue(dcodeasw.iValue) + "'";
                    object dcodeobj = dc8.ExecuteScalar(sql8);
                    if (!object.Equals(dcodeobj, null))
                    {
                        dcodeasw.Text = dcodeobj.ToString();
                    }
                    dc8.Disconnect();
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
				
				// The same inputs as on first load are read again, so the number matches the form
				// date at save time.
				aid.Hid = "AT";
				aid.Pgid= btn.ProgramID;
				aid.inDate = ddate.iValue;                
                
				// The fresh number replaces the one shown since Page_Load before btn.BtnClick
				// runs; the same aid is then handed to UpddateHid.
				hid.iValue = iAutoID.GetAutoID(aid).AutoID;  
                
                //*回填取號資料
                iAutoID.UpddateHid(aid);
			}
			#endregion

			// Every button, including the save, ends here, after the numbering step.
			btn.BtnClick();
		}//end btn_ToolBarClick

		#endregion

        }//end class
}//end namespace
