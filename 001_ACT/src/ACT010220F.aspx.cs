/*
 * Form page for one act010220f record. Its toolbar works on the fields in Panel1, and on first
 * load it queries its record and then loads the body part, passing along the record's keys.
 */
namespace ACT
{
	using System;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;
	using System.Web.UI.HtmlControls;
	using Belneren.Web;
	using Belneren.Web.UI.WebControls;
	using Belneren.Web.UI.HtmlControls;
	using Belneren.Web.Utility;
	using Belneren.Web.Business;
	
	public class act010220f : System.Web.UI.Page 
	{
		protected HtmlForm form1;
		protected sMasterFormToolBar btn;
		protected iPanel Panel1;
		protected iTextBox courseid;
		protected iTextBox name;
		protected iHtmlInputHidden compid;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			// These are set on every request, postbacks included, before the first-load check.
			btn.DataContainer = Panel1;
			btn.IsDisplay= false;

			if(!Page.IsPostBack)
			{
				btn.DataSchema = "act010220f";
				AccessRight.SetUserRight(btn);

				// When opened with npg=newload, the page skips its own query and body load; the
				// keys it passes on carry npg=newload too.
				if(Request.QueryString["npg"] != "newload")
				{
					btn.QueryAction();
					// the account of the head goes to the body: its balances (act010220bg, queried with npg=newload) and form
					System.Collections.Specialized.NameValueCollection keys = new System.Collections.Specialized.NameValueCollection();
					keys.Add("npg", "newload");
					// These values are read only after QueryAction has run.
					keys.Add("courseid", courseid.iValue);
					keys.Add("compid", compid.iValue);
					btn.Head2Body = keys;
					btn.LoadBody();
				}
			}
		}

		protected void btn_ToolBarClick(object sender, EventArgs e)
		{
			btn.BtnClick();	
		}

	}
}
