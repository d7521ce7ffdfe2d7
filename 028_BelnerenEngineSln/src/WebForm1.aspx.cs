/*
 * Lists the primary key column names of the websetmodelfunctionstore table on every load, sorted
 * and separated by HTML line breaks, reading only the table schema through the provider DbSelector
 * returns.
 */
using System;
using System.Collections;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Collections.Generic;
using Belneren.Web.DataAccess;

namespace BelnerenEngineSln
{
    public partial class WebForm1 : System.Web.UI.Page
    {
        protected HtmlForm form1;
        protected Literal Literal1;

        protected void Page_Load(object sender, EventArgs e)
        {

            string strPK = "";
            BaseDataProvider objDatabase = null;

            objDatabase = Belneren.Web.DataAccess.DbSelector.GetDbClass();

            DataTable dtSchemalfunctionstore = objDatabase.GetDataTableSchemaOnly("websetmodelfunctionstore");

            // The sorted list puts the names in order, and column names within one table are
            // distinct, so Add never meets a duplicate key.
            SortedList<string, string> SLIST = new SortedList<string, string>();
            foreach (DataColumn dc in dtSchemalfunctionstore.PrimaryKey)
            {
                SLIST.Add(dc.ColumnName, dc.ColumnName);
            }
            foreach (string key in SLIST.Keys)
            { 
                // A table with no primary key leaves the literal empty, while keys id and code
                // give code<br>id<br>.
                strPK = strPK + key + "<br>";            
            }
            Literal1.Text = strPK;

        }
        protected void Button1_Click(object sender, EventArgs e)
        {

        }
    }
}
