/*
 * Page class with an empty Page_Load and a reference to the page's HtmlForm.
 */
using System;
using Belneren.Web.UI.HtmlControls;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace SOR
{
	public class QueryHandle : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm Form1;
		protected void Page_Load(object sender, System.EventArgs e)
		{
		}
	}
}
