/*
 * Edit form for an incoreset record of type pa, where the toolbar loads and saves the fields
 * inside Panel1. On first load it binds the option lists from apcodeb, fixes type to pa and compid
 * to the current company. Unless the query string carries npg=newload, it also loads a record and
 * shows the course name in place of its code. On Save in Add mode it does not hand over to the
 * toolbar when the hid already exists for that type and company.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Belneren.Web;
using Belneren.Web.UI;
using Belneren.Web.UI.WebControls;
using Belneren.Web.UI.HtmlControls;
using Belneren.Web.DataAccess;

namespace INC
{
	//The class definition of INC010107f.
	public class INC010107f : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm Form1;
		protected Belneren.Web.Business.sMasterFormToolBar btn;
		protected Belneren.Web.UI.WebControls.iPanel Panel1;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden compid;
		protected Belneren.Web.UI.HtmlControls.iHtmlInputHidden type;
		protected Belneren.Web.UI.WebControls.iTextBox hid;
		protected Belneren.Web.UI.WebControls.iTextBox name;
		protected Belneren.Web.UI.WebControls.iRadioButtonList codeias;
		protected Belneren.Web.UI.WebControls.iDropDownInput courseid;
		protected Belneren.Web.UI.WebControls.iDropDownList codeity;
		protected Belneren.Web.UI.WebControls.iRadioButtonList cdit;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			// Put user code to initialize the page here	
			(this.btn).DataContainer = Panel1;
			(this.btn).IsDisplay = false;
			// DataContainer and IsDisplay above are set on every request, and everything in this
			// block runs only on first load.
			if(!IsPostBack){
				//在该部分置初值
				(this.btn).DataSchema="INC010107f";
				Belneren.Web.Business.AccessRight.SetUserRight(this.btn);
				
				compid.iValue=Belneren.Web.Business.Business.Compid;
				
				//Radiobutton 绑定IAS选项
				string StrCustom = "select othername,code from apcodeb where otherid='IAS'";
				// Each of the three option lists reads othername and code from apcodeb and is
				// picked by otherid: IAS here, then pty and acd below.
				this.codeias.DataBind(StrCustom, "");

				type.iValue="pa"; 
				
				//科目
				courseid.DataSchema="INC010107f";
				courseid.FieldID="courseid";

				//绑定种类选项
				string passSql="select othername,code from apcodeb where otherid='pty'";
				this.codeity.DataBind(passSql,false,iItemType.ItemIsString,"0");

				//绑定费用id
				string cdiSql="select othername,code from apcodeb where otherid='acd'";
				//绑定项目
				this.cdit.DataBind(cdiSql, "");

				//从外部页面关联带key参数的处理
				if(Request.QueryString["npg"]!="newload"){
					(this.btn).QueryAction();
					// Runs when npg is absent or has any value other than newload, after
					// QueryAction has filled courseid. The actcourseh lookup then replaces the
					// shown code with the course name, and a DBNull result leaves the text
					// unchanged.
					BaseDataProvider dbProvider=DbSelector.GetDbClass();
					string strsql="select name from actcourseh where courseid='"+(courseid.iValue ?? "").Replace("'", "''")+"'";
					strsql=strsql+" and compid='"+Belneren.Web.Business.Business.Compid+"'";
					object v=dbProvider.ExecuteScalar(strsql);
					if(!(v is DBNull)){
						courseid.Text=Convert.ToString(v);
					}

					dbProvider.Disconnect();
					dbProvider.Dispose();
				}
			}
		}

		protected void btn_ToolBarClick(object sender, System.EventArgs e)
		{
			//新增的时候要判断帐户是否已经存在
			BaseDataProvider dbProvider=DbSelector.GetDbClass();
			string strsql;
			// Only a Save in Add mode is checked, so edits and other buttons go straight to
			// BtnClick.
			if (btn.PgMode == Belneren.Web.PageMode.Add && btn.ButtonID==Belneren.Web.iButtonID.Save){
				strsql="select count(*) from incoreset";
				strsql=strsql+" where hid='"+(hid.iValue ?? "").Replace("'", "''")+"' and type='pa'";
				strsql=strsql+" and compid='"+(compid.iValue ?? "").Replace("'", "''")+"'";
				// A count above zero for the same hid, type pa and compid returns here, before
				// BtnClick, so the toolbar never gets the save.
				if (Convert.ToInt16(dbProvider.ExecuteScalar(strsql))>0){
					btn.MsgBox("紀錄已經存在",Belneren.Web.PageMode.NoSet);
					return;
				}
			}

			(this.btn).BtnClick();
		}
	}
}
