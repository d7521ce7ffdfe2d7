/*
 * Shows a product record with its picture and an editable grid of syj_productas rows, joined to
 * material and as-code names. Page_Load runs on every request: it copies npg into newload, hides
 * the toolbar, applies the user's rights and switches the picture. On the first request it also
 * binds the codeas list and, unless npg is newload, loads the record, resolves the codequo name
 * and binds the grid for the loaded productid. The toolbar, query and delete handlers each finish
 * by calling bindAs with the product id currently in the form.
 */
using System;
using System.Configuration;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web.Business;
using Belneren.Web.Utility;
using Belneren.Web.DataAccess;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.UI.Utility;
using System.Web.UI.WebControls;

namespace SOR
{
    public partial class SYJ0102f : System.Web.UI.Page
    {

        protected void Page_Load(object sender, EventArgs e)
        {
            // newload follows npg on every request, and btn_ToolBarClick sets it to edit after a
            // toolbar action.
            newload.iValue = Request.QueryString["npg"];
            #region For sMasterForm
            btn.DataContainer = this.Panel1;
            #endregion

            btn.IsDisplay = false;
            Belneren.Web.Business.AccessRight.SetUserRight(btn);

            asGridView.Attributes["bordercolor"] = "#666666";
            // A single provider serves the whole of Page_Load and is disconnected and disposed at
            // its end, whichever branch ran.
            Belneren.Web.DataAccess.BaseDataProvider dbClass = Belneren.Web.DataAccess.DbSelector.GetDbClass();
            string SqlStr;
            object obj;
            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "SYJ0102f";
                compid.iValue = Belneren.Web.Business.Business.Compid;
                

                SqlStr = "select * from apcodeb where otherid='as'";
                codeas.DataBind(SqlStr, false);

                if (Request.QueryString["npg"] == "newload")
                {
                }
                else
                {
                    // QueryAction fills the form first, because the name lookup below reads
                    // codequo's loaded code and bindAs reads the loaded productid.
                    btn.QueryAction();
                    //匯率
                    SqlStr = "select othername from apcodeb where otherid='quo' and code='" + (codequo.iValue ?? "").Replace("'", "''") + "'";
                    obj = dbClass.ExecuteScalar(SqlStr);
                    // codequo.Text is replaced by the looked-up name only when the result is not
                    // null.
                    if (obj != null)
                    {
                        codequo.Text = (string)obj;
                    }
                    //显示表体
                    bindAs(productid.Text);
                    g_productid.Text=productid.Text;
                }
            }

            if (imgsrc.iValue != "")
            {
                // This runs on every request. A non-empty imgsrc such as a.jpg gives the URL
                // ../updimg/a.jpg, shows the image and hides the nopic table; an empty value does
                // the reverse.
                img.ImageUrl = "../updimg/" + imgsrc.iValue;
                img.Style.Add("display", "block");
                nopic.Style.Add("display", "none"); 
            }
            else
            {
                img.Style.Add("display", "none");
                nopic.Style.Add("display", "block"); 
            }

            dbClass.Disconnect();
            dbClass.Dispose();
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            // Page_Load has already run for this postback. After BtnClick, the grid is rebound and
            // the image URL is set again from the productid and imgsrc the toolbar action left
            // behind.
            btn.BtnClick();
            newload.iValue = "edit";
            //显示表体
            bindAs(productid.Text);
            img.ImageUrl = "../updimg/" + imgsrc.iValue;

        }


        protected void cat1_Click(object sender, EventArgs e)
        {

        }

        protected void storeCatList()
        {
            string SqlStr = "select a.catid,substring(a.catid,1,4),(select shortname from syj_category where catid=substring(a.catid,1,4)) || case when a.catid >=substring(a.catid || 'q',1,8)  then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,8)) else '' end || case when a.catid >=substring(a.catid || 'z',1,12) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,12)) else '' end || case when a.catid >=substring(a.catid || 'q',1,16) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,16)) else '' end || case when a.catid >=substring(a.catid || 'q',1,20) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,20)) else '' end || case when a.catid >=substring(a.catid || 'q',1,24) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,24)) else '' end || case when a.catid >=substring(a.catid || 'q',1,28) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,28)) else '' end || case when a.catid >=substring(a.catid || 'q',1,32) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,32)) else '' end || case when a.catid >=substring(a.catid || 'q',1,36) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,36)) else '' end || case when a.catid >=substring(a.catid || 'q',1,40) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,40)) else '' end  as shortname from syj_products_category a where a.codesou='01' and a.productid='"+productid.Text+"' order by a.catid";
            
        }

        protected void totCatList()
        {
            // Connects through the ConnectStringtot application setting instead of the default
            // connection.
            Belneren.Web.DataAccess.BaseDataProvider tot = Belneren.Web.DataAccess.DbSelector.GetDbClass(System.Web.Configuration.WebConfigurationManager.AppSettings["ConnectStringtot"]);

            // shortname builds a path of category short names joined by -->, one name per
            // 4-character level from 4 up to 40. Level n is added when catid >=
            // substring(catid||'q',1,n). That holds only when catid has at least n characters,
            // because the right side is then a prefix of catid; otherwise it is catid with a
            // letter appended, which sorts after catid. An 8-character catid therefore yields the
            // names for its first 4 and first 8 characters.
            string SqlStr = "select a.catid,substring(a.catid,1,4),(select shortname from syj_category where catid=substring(a.catid,1,4)) || case when a.catid >=substring(a.catid || 'q',1,8)  then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,8)) else '' end || case when a.catid >=substring(a.catid || 'z',1,12) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,12)) else '' end || case when a.catid >=substring(a.catid || 'q',1,16) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,16)) else '' end || case when a.catid >=substring(a.catid || 'q',1,20) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,20)) else '' end || case when a.catid >=substring(a.catid || 'q',1,24) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,24)) else '' end || case when a.catid >=substring(a.catid || 'q',1,28) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,28)) else '' end || case when a.catid >=substring(a.catid || 'q',1,32) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,32)) else '' end || case when a.catid >=substring(a.catid || 'q',1,36) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,36)) else '' end || case when a.catid >=substring(a.catid || 'q',1,40) then  '-->' || (select shortname from syj_category where catid=substring(a.catid,1,40)) else '' end  as shortname from syj_products_category a where a.codesou='02' and a.productid='" + (productid.Text ?? "").Replace("'", "''") + "' order by a.catid";
            DataTable dt1 = tot.GetDataTable(SqlStr);
            
            tot.Disconnect();
        }

        /// <summary>
        /// The productid parameter shadows the text box of the same name. Its quotes are doubled
        /// before it is embedded. The material name is matched on both matid and compid, and the
        /// as-code name comes from apcodeb entries with otherid as.
        /// </summary>
        protected void bindAs(string productid)
        {
            Belneren.Web.DataAccess.BaseDataProvider dbClass = Belneren.Web.DataAccess.DbSelector.GetDbClass();
            string SqlStr = " select a.*,p.matname,ap.othername from syj_productas a left join material p on a.matid=p.matid and a.compid=p.compid";
            SqlStr += "  left join apcodeb ap on ap.code=a.codeas and ap.otherid='as'";
            SqlStr = SqlStr + " where a.productid='" + (productid ?? "").Replace("'", "''") + "'";
            DataTable dt = dbClass.GetDataTable(SqlStr);
            if (dt.Rows.Count > 0)
            {
                asGridView.DataSource = dt;
                asGridView.DataBind();
            }
            else
            {
                // An empty result gets one blank row. After binding, that row is tagged
                // RowState.Add, tinted and hidden, so asGridView.Rows[0] always exists.
                // RegisterScript then runs after binding in both branches.
                dt.Rows.Add(dt.NewRow());
                asGridView.DataSource = dt;
                asGridView.DataBind();

                asGridView.Rows[0].Attributes["RowState"] = "RowState.Add";
                asGridView.Rows[0].Attributes["bgcolor"] = "LightGreen";
                asGridView.Rows[0].Attributes["style"] = "display:none;";
            }

            asGridView.RegisterScript();
            dbClass.Disconnect();
        }

        protected void btnDelAs_Click(object sender, EventArgs e)
        {

            // 表体中标为删除的行按键值(带参数)删除, 再显示表体
            Belneren.Web.DataAccess.BaseDataProcess dbProc = Belneren.Web.DataAccess.DbSelector.GetDbProcess();
            foreach (DataRow row in asGridView.GetDataTable().Rows)
            {
                // Deleted rows expose their values only through DataRowVersion.Original. The key
                // takes productid from the form rather than from the row, along with the session
                // company and the row's original matid. Rebinding afterwards restores the hidden
                // blank row if the grid was emptied.
                if (row.RowState != DataRowState.Deleted) continue;
                System.Collections.Specialized.NameValueCollection where = new System.Collections.Specialized.NameValueCollection();
                where["compid"] = Belneren.Web.Business.Business.Compid; where["productid"] = productid.Text; where["matid"] = row["matid", DataRowVersion.Original].ToString();
                dbProc.NV_Delete(where, "syj_productas");
            }
            bindAs(productid.Text);
        }
        protected void btnAsQuery_Click(object sender, EventArgs e)
        {
            // Rebinds the grid for the product id currently in the form.
            bindAs(productid.Text);
        }

        protected void btnTotCat_Click(object sender, EventArgs e)
        {
            totCatList();
        }

        protected void btnStoreCat_Click(object sender, EventArgs e)
        {
            storeCatList();
        }

    }
}
