using System;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;

namespace EIS
{
    /// <summary>
    /// The messages the logged-in user has received (apmessageh rows of recempid, the ones MainMenu
    /// counts under "Messages"), newest first, with the sender's name. EisHandle.aspx?HD=Alerts frames it.
    /// </summary>
    public class OpenAlerts : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected GridView AlertsGV;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                string sql = "select m.bodyno,m.ddate,coalesce(u.uname,m.sendempid) as sender,m.title,m.memo from apmessageh m"
                    + " left join apuser u on u.userid=m.sendempid where m.recempid=" + DbSelector.ParameterHead + "userid order by m.bodyno desc";
                BaseDataProvider db = DbSelector.GetDbClass();
                IDbCommand cmd = db.GetCommand(sql);
                IDataParameter p = db.GetParameter();
                p.ParameterName = DbSelector.ParameterHead + "userid";
                p.Value = Business.Userid;
                cmd.Parameters.Add(p);
                DataTable dt = db.GetDataTable();
                db.Dispose();
                AlertsGV.DataSource = dt;
                AlertsGV.DataBind();
            }
        }
    }
}
