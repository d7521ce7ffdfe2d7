/*
 * Serves an asset class tree that the browser expands by calling getServerResponse as a page
 * method. The first load and each Query click register a startup script that requests the root
 * path '~/'. Each call carries a node path and a from/to class range, separated by '|'. The method
 * counts '}' in the path to pick the level, reads child rows from assclassh, assclassm or
 * assclassb within that range, and returns the path followed by one '^'-prefixed entry per child.
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Belneren.Web;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.Business;


namespace Asset
{
    public partial class ClassTreeGridPage : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!this.Page.IsPostBack)
            {
                btn.DataSchema = "ass0108g";
                btn.IsDisplay = false;
                ClientScript.RegisterStartupScript(this.GetType(), "000", "<script language=javascript>startRequest('~/');</script>");
            }
        }

        protected void btn_ToolBarClick(object sender, EventArgs e)
        {
            switch (btn.ButtonID)
            {
                case iButtonID.Query:
                    ClientScript.RegisterStartupScript(this.GetType(), "000", "<script language=javascript>startRequest('~/');</script>");
                    break;
            }
        }

        [System.Web.Services.WebMethod]
        public static string getServerResponse(string path)
        {
            try
            {
                // Input looks like path|from|to, and everything after the first '|' splits into
                // the two bounds. If there is no '|' at all, QueryArr has one element, QueryArr[1]
                // throws, and the catch returns an empty string.
                string QueryStr = path.Substring(path.IndexOf("|") + 1);

                String[] QueryArr = QueryStr.Split('|');



                // An empty lower bound stays empty. An empty upper bound becomes a fixed string of
                // Z letters, so the between clause always has two ends.
                if (String.IsNullOrEmpty(QueryArr[0]))

                    QueryArr[0] = "";

                if (String.IsNullOrEmpty(QueryArr[1]))

                    QueryArr[1] = "ZZZZZZZZZZ";

                QueryArr[0] = QueryArr[0].Replace("'", "''");
                QueryArr[1] = QueryArr[1].Replace("'", "''");

                path = path.Substring(0, path.IndexOf("|"));

                BaseDataProvider iDBClass = DbSelector.GetDbClass();
                string html = path;


                System.Collections.ArrayList TagArray = new System.Collections.ArrayList();
                // Reply separators: '^' comes before each entry, '}' joins path levels, and '{'
                // joins the fields of one entry.
                String tag = "^";
                String tagFun = "}";
                String tagField = "{";

                string[] ipathArr = path.Split(Convert.ToChar(tagFun));


                // The number of '}' characters gives the depth. Zero covers the root or a top
                // class id, and one covers a top/middle pair. Deeper paths match no case and
                // return only the path.
                switch (path.Length - path.Replace(tagFun, "").Length)
                {
                    case 0:

                        if (path == "~/" || path == "")
                        {

                            //--層級1


                            System.Data.IDataReader myidr1 = iDBClass.GetDataReader("select classhid,(select count(*) from assclassm where assclassm.classhid=assclassh.classhid) as \"count\",classhid||'/'||coalesce(classhname,'') as classhname from assclassh where classhid between '" + QueryArr[0] + "' and '" + QueryArr[1] + "' ");
                            while (myidr1.Read())
                            {
                                // Each top-level entry is id{child count{id/name{link, for example
                                // A1{2{A1/Tools{ass0108f.aspx?classhid=A1.
                                TagArray.Add(myidr1["classhid"].ToString() + tagField + myidr1["count"].ToString() + tagField + myidr1["classhname"].ToString() + tagField + "ass0108f.aspx?classhid=" + myidr1["classhid"].ToString());
                            }
                            myidr1.Close();
                        }
                        else
                        {

                            //--層級2
                            System.Data.IDataReader myidr2 = iDBClass.GetDataReader("select classmid,(select count(*) from assclassb where assclassb.classhid=assclassm.classhid and assclassb.classmid=assclassm.classmid) as \"count\",classmid||'/'||coalesce(classmname,'') as classmname from assclassm where classhid='" + path.Replace("'", "''") + "' and classhid between '" + QueryArr[0] + "' and '" + QueryArr[1] + "' ");
                            while (myidr2.Read())
                            {
                                // Middle-level entries are prefixed with the parent path: path A1
                                // and classmid M1 give
                                // A1}M1{count{name{ass0108sf.aspx?classhid=A1&classmid=M1.
                                TagArray.Add(path + tagFun + myidr2["classmid"].ToString() + tagField + myidr2["count"].ToString() + tagField + myidr2["classmname"].ToString() + tagField + "ass0108sf.aspx?classhid=" + path + "&classmid=" + myidr2["classmid"].ToString());
                            }
                            myidr2.Close();
                        }

                        break;

                    case 1:

                        //--層級3
                        System.Data.IDataReader myidr3 = iDBClass.GetDataReader("select classbid,classbid||'/'||coalesce(classbname,'') as classbname from assclassb where classhid='" + ipathArr[0].Replace("'", "''") + "' and classmid='" + ipathArr[1].Replace("'", "''") + "' and classhid between '" + QueryArr[0] + "' and '" + QueryArr[1] + "' ");
                        while (myidr3.Read())
                        {
                            // Bottom-level entries have count 0 and an empty link, so they end at
                            // the last '{'.
                            TagArray.Add(path + tagFun + myidr3["classbid"].ToString() + tagField + "0" + tagField + myidr3["classbname"].ToString() + tagField);
                        }
                        myidr3.Close();
                        break;
                }

                foreach (String str in TagArray)
                {
                    html += tag + str;
                }
                iDBClass.Disconnect();
                return html;
            }
            catch (Exception ex)
            {
                // Any failure is logged by its message and yields an empty string.
                iMessage.ErrMsgLog(ex.Message);
                return "";
            }
        }
    }
}
