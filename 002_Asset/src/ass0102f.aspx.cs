/*
 * Shows and edits one asset record with its lookup fields and detail lines. On the first request
 * it points the toolbar and lookup dropdowns at schema "ass0102f" and fills the codeasv list. It
 * then sets compid from the login company. Unless the query string marks a new record, it queries
 * the record and loads its detail lines keyed by compid and meansid. It then resolves each
 * lookup's stored code to display text, opening and disconnecting a separate provider per lookup.
 * The three class dropdowns form a head/middle/base chain: each selected-change handler passes the
 * parent ids to the child's lookup and clears the children when the parent is emptied.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using Belneren.Web;
using Belneren.Web.Utility;
using Belneren.Web.UI;
using Belneren.Web.UI.WebControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;
namespace Asset
{
    public class AssetFormPage : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        //Belneren ToolBar
        protected Belneren.Web.Business.sMasterFormToolBar btn;
        protected Belneren.Web.UI.WebControls.iPanel Panel1;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
        protected Belneren.Web.UI.WebControls.iTextBox meansid;
        protected Belneren.Web.UI.WebControls.iTextBox meansname;
        protected Belneren.Web.UI.WebControls.iDropDownInput classhid;
        protected Belneren.Web.UI.WebControls.iDropDownInput classmid;
        protected Belneren.Web.UI.WebControls.iDropDownInput classbid;
        protected Belneren.Web.UI.WebControls.iTextBox spec;
        protected Belneren.Web.UI.WebControls.iDropDownInput codeuni;
        protected Belneren.Web.UI.WebControls.iTextBoxNumeric qty;
        protected Belneren.Web.UI.WebControls.iTextBoxDate purchasedate;
        protected Belneren.Web.UI.WebControls.iDropDownInput vendid;
        protected Belneren.Web.UI.WebControls.iDropDownList codeasv;
        protected Belneren.Web.UI.WebControls.iDropDownInput deptid;
        protected Belneren.Web.UI.WebControls.iDropDownInput codeasw;
        protected Belneren.Web.UI.WebControls.iDropDownInput codeasc;
        protected Belneren.Web.UI.WebControls.iDropDownInput userid;
        protected Belneren.Web.UI.WebControls.iTextBox memo;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden iahid;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden carid;
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden purchaseamt; //取得金額
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden usefixed;//可用年限
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden overmeasure;//決算數量
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden perioddis;//當期折舊
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden cumulatedis;//累計折舊
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden netvalue;//財產淨值
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden improveval;//改良增值
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden begdismonth;//應提列月份
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden enddismonth;//決算提列月份
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden extendmonth;//可延長月數
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden begextend;//延長起始月份
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden endextend;//延長截止月份
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden periodext;//繼續使用月數
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden courseidc;//資訊(折舊科目)
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden coursebidc; //子目(折舊科目)
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden courseidd;//資訊(待折減額)
        protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden coursebidd; //子目(待折減額)



        /// <summary>
        /// Returns null unchanged; otherwise doubles every single quote so the value can sit inside
        /// a quoted SQL literal, e.g. O'Neil becomes O''Neil.
        /// </summary>
        private static string SqlText(string value)
        {
            return value == null ? value : value.Replace("'", "''");
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // Set on every request, postbacks included, because this runs outside the first-load
            // branch; only the setup below is limited to the first request.
            btn.DataContainer = Panel1;
            btn.IsDisplay = false;
            string sqlstr;
            BaseDataProvider dbClass;

            if (!Page.IsPostBack)
            {
                btn.DataSchema = "ass0102f";
                // Runs after DataSchema is assigned, so the rights are applied to the toolbar
                // already bound to schema "ass0102f".
                AccessRight.SetUserRight(btn);
                //初始化
                classhid.DataSchema = "ass0102f";
                classhid.FieldID = "classhid";
                classmid.DataSchema = "ass0102f";
                classmid.FieldID = "classmid";
                classbid.DataSchema = "ass0102f";
                classbid.FieldID = "classbid";
                codeuni.DataSchema = "ass0102f";
                codeuni.FieldID = "codeuni";
                vendid.DataSchema = "ass0102f";
                vendid.FieldID = "vendid";
                sqlstr = "select othername,code from apcodeb where otherid = 'asv'";
                // The list options come from the othername and code columns of every apcodeb row
                // whose otherid is 'asv'.
                codeasv.DataBind(sqlstr, true, iItemType.ItemIsString, "0");
                deptid.DataSchema = "ass0102f";
                deptid.FieldID = "deptid";
                codeasw.DataSchema = "ass0102f";
                codeasw.FieldID = "codeasw";
                codeasc.DataSchema = "ass0102f";
                codeasc.FieldID = "codeasc";
                // Default on first load. On the query path the name lookup for codeasc reads
                // whatever iValue holds after the record query.
                codeasc.iValue = "01";
                userid.DataSchema = "ass0102f";
                userid.FieldID = "userid";
                //登入單位           
                compid.iValue = Business.Compid;   
    
                //若是從grid的hpstr直接click來的，進入此頁面時，
                //會將指定的鍵值記在hrefkey中，網頁會顯示該筆資料的內容
                if (Request.QueryString["npg"] != "newload")
                {
                    // Must come before the key collection and the name lookups, because they read
                    // compid, meansid and the code fields' iValue after this call.
                    btn.QueryAction();
                    // the asset of the head goes to its custody lines (ass0102bg, ass0102bf)
                    System.Collections.Specialized.NameValueCollection keys = new System.Collections.Specialized.NameValueCollection();
                    keys.Add("compid", compid.iValue);
                    keys.Add("meansid", meansid.iValue);
                    // Head2Body is assigned before LoadBody, so the body load sees these two keys.
                    btn.Head2Body = keys;
                    btn.LoadBody();

                    //處理bindtext
                    dbClass = DbSelector.GetDbClass();
                    // Head class name lookup. It is the only lookup that clears Text when no row
                    // matches, e.g. classhid "A1" with no assclassh row leaves Text "".
                    sqlstr = "select classhname from assclassh where classhid='" + SqlText(classhid.iValue) + "'";
                    object assclassh_classhid = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(assclassh_classhid, null))
                    {
                        classhid.Text = assclassh_classhid.ToString();
                    }
                    else
                    {
                        classhid.Text = "";
                    }
                    assclassh_classhid = null;
                    dbClass.Disconnect();

                    dbClass = DbSelector.GetDbClass();
                    // Middle class names are keyed by both classmid and classhid, so the same
                    // classmid under two heads can resolve to different names. When no row
                    // matches, Text keeps its previous value.
                    sqlstr = "select classmname from assclassm where classmid='" + SqlText(classmid.iValue) + "' and classhid='" + SqlText(classhid.iValue) + "'";
                    object assclassm_classmid = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(assclassm_classmid, null))
                    {
                        classmid.Text = assclassm_classmid.ToString();
                    }
                    assclassm_classmid = null;
                    dbClass.Disconnect();


                    dbClass = DbSelector.GetDbClass();
                    // Base class names need the full three-part key: classbid, classmid and
                    // classhid.
                    sqlstr = "select classbname from assclassb where classbid='" + SqlText(classbid.iValue) + "' and classmid='" + SqlText(classmid.iValue) + "' and classhid='" + SqlText(classhid.iValue) + "'";
                    object assclassb_classbid = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(assclassb_classbid, null))
                    {
                        classbid.Text = assclassb_classbid.ToString();
                    }
                    assclassb_classbid = null;
                    dbClass.Disconnect();

                    dbClass = DbSelector.GetDbClass();
                    // The || concatenation shows the unit as name plus code, e.g. othername "Set"
                    // and code "05" give "Set(05)".
                    sqlstr = "select othername||'('||code||')' as othername from apcodeb where code ='" + SqlText(codeuni.iValue) + "' and otherid='UNI'";
                    object apcodeb_code = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(apcodeb_code, null))
                    {
                        codeuni.Text = apcodeb_code.ToString();
                    }
                    apcodeb_code = null;
                    dbClass.Disconnect();

                    dbClass = DbSelector.GetDbClass();
                    sqlstr = "select name from dept where deptid='" + SqlText(deptid.iValue) + "' ";
                    object dept_deptid = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(dept_deptid, null))
                    {
                        deptid.Text = dept_deptid.ToString();
                    }
                    dept_deptid = null;
                    dbClass.Disconnect();

                    dbClass = DbSelector.GetDbClass();
                    sqlstr = "select shortname from vend where vendid='" + SqlText(vendid.iValue) + "' ";
                    object vend_vendid = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(vend_vendid, null))
                    {
                        vendid.Text = vend_vendid.ToString();
                    }
                    vend_vendid = null;
                    dbClass.Disconnect();


                    dbClass = DbSelector.GetDbClass();
                    sqlstr = "select othername from apcodeb where code ='" + SqlText(codeasw.iValue) + "' and otherid='ASW'";
                    object apcodeb_codeasw = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(apcodeb_codeasw, null))
                    {
                        codeasw.Text = apcodeb_codeasw.ToString();
                    }
                    apcodeb_codeasw = null;
                    dbClass.Disconnect();

                    dbClass = DbSelector.GetDbClass();
                    sqlstr = "select othername from apcodeb where code ='" + SqlText(codeasc.iValue) + "' and otherid='ASC'";
                    object apcodeb_codeasc = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(apcodeb_codeasc, null))
                    {
                        codeasc.Text = apcodeb_codeasc.ToString();
                    }
                    apcodeb_codeasc = null;
                    dbClass.Disconnect();


                    dbClass = DbSelector.GetDbClass();
                    // The user is shown the same way as the unit, e.g. uname "Lee" with userid
                    // "u01" gives "Lee(u01)".
                    sqlstr = "select uname||'('||userid||')' as uname from apuser where userid ='" + SqlText(userid.iValue) + "'";
                    object apuser_userid = dbClass.ExecuteScalar(sqlstr);
                    if (!object.Equals(apuser_userid, null))
                    {
                        userid.Text = apuser_userid.ToString();
                    }
                    apuser_userid = null;
                    dbClass.Disconnect();



                }

            }
        }
        protected void btn_ToolBarClick(object sender, System.EventArgs e)
        {
            // All toolbar buttons are handled by the toolbar's own BtnClick.
            btn.BtnClick();
        }

        /// <summary>
        /// Rebinds the middle lookup to the chosen head, e.g. classhid "A" gives Parameters
        /// "&amp;classhid=A". An emptied head also clears the middle and base selections.
        /// </summary>
        protected void classhid_OnSelectedChange(object sender, EventArgs e)
        {
            classmid.DataSchema = btn.DataSchema;
            classmid.FieldID = "classmid";
            classmid.Parameters = "&classhid=" + classhid.iValue;
            if (classhid.iValue == "")
            {
                classmid.iValue = "";
                classmid.Text = "";

                classbid.iValue = "";
                classbid.Text = "";
            }

            classbid.DataSchema = btn.DataSchema;
            classbid.FieldID = "classbid";
            // Built after the clearing above, so an emptied head yields "&classhid=&classmid="
            // rather than keeping a stale middle id.
            classbid.Parameters = "&classhid=" + classhid.iValue + "&classmid=" + classmid.iValue;
        }

        /// <summary>
        /// Only the base level depends on the middle class, so only classbid is rebound and, when
        /// classmid is empty, cleared.
        /// </summary>
        protected void classmid_OnSelectedChange(object sender, EventArgs e)
        {
            classbid.DataSchema = btn.DataSchema;
            classbid.FieldID = "classbid";
            classbid.Parameters = "&classhid=" + classhid.iValue + "&classmid=" + classmid.iValue;
            if (classmid.iValue == "")
            {
                classbid.iValue = "";
                classbid.Text = "";
            }
        }
    }
}
