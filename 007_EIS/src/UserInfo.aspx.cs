/*
 * Shows the current user's id and name, and lists every role name assigned to that user in
 * apuserrole.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Belneren.Web.DataAccess;
using Belneren.Web.Business;

namespace EIS
{
    public partial class UserInfo : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            this.Userid.iValue = LoginUser.Userid;
            this.UserName.iValue = EisShare.UserName();
            BaseDataProvider db = DbSelector.GetDbClass();
            // The left join returns a row for each assignment even when aprole has no match. Those
            // rows come back with a null name.
            string role = "select aprole.rolename from apuserrole ur left join aprole on aprole.roleid=ur.roleid where userid='"+Business.Userid.Replace("'", "''")+"'";
            System.Data.IDataReader rd = db.GetDataReader(role);
            while (rd.Read())
            {
                if (!(rd[0] is System.DBNull))
                {
                    // Null names are skipped, and each remaining role is appended followed by a
                    // newline.
                    UserRole.iValue += rd[0].ToString()+"\n";
                }
            }
            db.Disconnect();
            db.Dispose();
        }
    }
}
