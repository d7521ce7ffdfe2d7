/// <summary>
/// 系统主界面(包括快捷菜单、数据与模型菜单)
/// </summary>

using System;
using System.Data;
using Npgsql;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.Business;
using System.IO;
using System.Collections.Generic;
using System.Text;
using System.Configuration;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.Services;

namespace EIPPAD
{
    public class MainMenu : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlHead Head1;
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected ScriptManager ScriptManager1;
        protected UpdatePanel UpdatePanel1;
        protected DataList ProgramsDL;
        protected DataList MenuDL;
        protected Button RefreshBtn;

        protected void Page_Load(object sender, EventArgs e)
        {
            iMessage.RegisterSystemConst(this);

            if (!IsPostBack)
            {
                bindDataList();
                GenerateOutLookBar();
            }
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a single-quoted SQL literal; for
        /// example, O'Neil becomes O''Neil. A null input is returned as null, and concatenating
        /// null into the SQL text adds nothing.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        #region

        /// <summary>
        /// Fills ProgramsDL with the user's shortcuts and registers their ids as the client array
        /// ShortCuts. Page_Load calls it on the first request and RefreshBtn_Click calls it on
        /// postbacks, so it must rebuild everything from the database each time.
        /// </summary>
        private void bindDataList()
        {
            List<string> icons = new List<string>();

            // The base names of these icons are the candidates for the imgid column. A shortcut
            // whose pgid matches one of them uses its own icon; the others take icons from this
            // list in turn.
            string[] f = Directory.GetFiles(HttpContext.Current.Request.PhysicalApplicationPath + "/EIPPAD/images/Program/", "*.png");
            foreach (string a in f)
            {
                icons.Add(Path.GetFileNameWithoutExtension(a));
            }

            // Sorting makes the order in which unmatched shortcuts receive icons the same on every
            // request, whatever order the directory listing returns.
            icons.Sort();


            // ShortCut 表
            DataTable dt = new DataTable();
            // These five columns are the fields the ProgramsDL template binds to. hpstr holds the
            // javascript link and imgid the icon base name.
            dt.Columns.Add(new DataColumn("pgid", typeof(String)));
            dt.Columns.Add(new DataColumn("imgid", typeof(String)));
            dt.Columns.Add(new DataColumn("name", typeof(String)));
            dt.Columns.Add(new DataColumn("title", typeof(String)));
            dt.Columns.Add(new DataColumn("hpstr", typeof(String)));

            // num is the position in icons of the next fallback icon, and scLists collects the
            // comma-separated pgids for the client array.
            int num = 0;
            string scLists = "";

            BaseDataProvider iProvider = DbSelector.GetDbClass();
            DataRow drmp;

            // Only rows flagged isshortcut='1' are shown here. setShortCut and delShortCut
            // maintain those rows.
            string selectsql = "select * from apfavorates where userid='" + EscapeSql(Business.Userid) + "' and isshortcut='1' ";

            string compfld = ConfigurationManager.AppSettings["UserCompField"];

            // 由于公用表字段内容都一致，多公司更改影响太大,目前是先设置多公司数据库（UserCompField='compid'），主页面显示才区分公司
            if (!string.IsNullOrEmpty(compfld))
            {
                selectsql += " and compid='" + EscapeSql(LoginUser.ApplicationId) + "'";
            }

            // porder sets the display order of the shortcuts.
            selectsql += " order by porder";

            DataView dv = iProvider.GetDataView(selectsql);
            foreach (DataRowView ro in dv)
            {

                // If anything fails for a shortcut, such as its program lookup or a missing
                // column, the empty catch drops it from both the table and the ShortCuts array.
                // The rest of the list still binds.
                try
                {
                    drmp = iXmlProvider.SelectDataRowProgramm(ro["pgid"].ToString());
                    string title = iMessage.GetTitle(drmp["titlekey"].ToString(), drmp["name"].ToString());


                    string scLink = "";
                    // Backslashes are escaped before quotes so that the escape characters added
                    // for quotes are not doubled. A title like it's becomes it\'s inside the
                    // single-quoted javascript argument.
                    scLink = "javascript:loadpg('../common/" + ModularService.GetPgHandle(drmp["codept"].ToString()) + "','" + drmp["pgid"] + "','" + title.Replace("\\", "\\\\").Replace("'", "\\'") + "'," + "'" + scLink + "',true)";

                    DataRow dr = dt.NewRow();

                    dr["pgid"] = drmp["pgid"];
                    if (icons.IndexOf(drmp["pgid"].ToString()) > -1)
                    {
                        dr["imgid"] = drmp["pgid"];
                    }
                    else                  
                    {
                        // Fallback icons are handed out in sorted order. With icons a, b and c,
                        // four shortcuts without their own icon get a, b, c, then a again.
                        dr["imgid"] = icons[num];
                        num++;
                    }

                    dr["name"] = title;
                    dr["title"] = title;
                    dr["hpstr"] = scLink;

                    dt.Rows.Add(dr);

                    // The wrap check runs after every row, even when the shortcut used its own
                    // icon and num did not move.
                    if (num >= icons.Count)
                        num = 0;

                    if (string.IsNullOrEmpty(scLists) == false)
                        scLists += ",";

                    // Each entry is the upper-cased pgid in double quotes, giving for example
                    // "PG1","PG2", which is the body of the JavaScript array literal.
                    scLists += "\"" + drmp["pgid"].ToString().ToUpper() + "\"";
                }
                catch (Exception)
                {
                }
            }


            iProvider.Disconnect();
            iProvider.Dispose();
            dv.Dispose();

            ProgramsDL.DataSource = dt;
            ProgramsDL.DataBind();

            dt.Dispose();

            // Registering against UpdatePanel1 lets the array be sent again when RefreshBtn causes
            // a partial postback inside that panel.
            ScriptManager.RegisterArrayDeclaration(UpdatePanel1, "ShortCuts", scLists);
        }
        #endregion

        #region 系统菜单
        /// <summary>
        /// Builds the system list in MenuDL from the systems the user may see. Each entry calls
        /// locationSys with the system's pid and uses the same icon-matching-then-rotation scheme
        /// as the shortcuts, drawn from the projects image folder.
        /// </summary>
        private void GenerateOutLookBar()
        {
            List<string> icons = new List<string>();

            string[] f = Directory.GetFiles(HttpContext.Current.Request.PhysicalApplicationPath + "/EIPPAD/images/projects/", "*.png");
            foreach (string a in f)
            {
                icons.Add(Path.GetFileNameWithoutExtension(a));
            }

            icons.Sort();

            DataTable dt = new DataTable();
            dt.Columns.Add(new DataColumn("pgid", typeof(String)));
            dt.Columns.Add(new DataColumn("imgid", typeof(String)));
            dt.Columns.Add(new DataColumn("name", typeof(String)));
            dt.Columns.Add(new DataColumn("title", typeof(String)));
            dt.Columns.Add(new DataColumn("hpstr", typeof(String)));

            DataRow[] systemsToShow = null;
            systemsToShow = Business.GetSysMenuDataRow(Business.Userid);
            int index = 0;
            if (systemsToShow != null)
            {
                DataRow dr = null;
                foreach (DataRow row in systemsToShow)
                {
                    // The GEN and POP systems are listed only when the current user id equals
                    // ManagerUserID, compared case-insensitively. Every other system is listed for
                    // anyone it is returned for.
                    if (row["pid"].ToString() == "GEN" || row["pid"].ToString() == "POP")
                    {
                        if (Business.Userid.ToLower() == Business.ManagerUserID.ToLower())
                        {
                            string strLink = "locationSys('" + row["pid"].ToString() + "')";
                            dr = dt.NewRow();
                            dr["pgid"] = row["pid"];
                            if (icons.IndexOf(row["pid"].ToString()) > -1)
                                dr["imgid"] = row["pid"].ToString();
                            else
                                dr["imgid"] = icons[index++];

                            if (index >= icons.Count)
                                index = 0;

                            dr["name"] = row["name"];
                            dr["title"] = row["name"];
                            dr["hpstr"] = strLink;
                            dt.Rows.Add(dr);
                        }
                    }
                    else
                    {
                        string strLink = "locationSys('" + row["pid"].ToString() + "')";
                        dr = dt.NewRow();
                        dr["pgid"] = row["pid"];
                        if (icons.IndexOf(row["pid"].ToString()) > -1)
                            dr["imgid"] = row["pid"].ToString();
                        else
                            dr["imgid"] = icons[index++];

                        if (index >= icons.Count)
                            index = 0;

                        dr["name"] = row["name"];
                        dr["title"] = row["name"];
                        dr["hpstr"] = strLink;
                        dt.Rows.Add(dr);
                    }
                }

                // When GetSysMenuDataRow returns null, MenuDL is left unbound.
                MenuDL.DataSource = dt;
                MenuDL.DataBind();
            }
        }
        #endregion
        /// <summary>
        /// Only the shortcut list is rebuilt here. MenuDL is bound only on the first load in
        /// Page_Load.
        /// </summary>
        protected void RefreshBtn_Click(object sender, EventArgs e)
        {
            bindDataList();
        }

        #region 获取系统主页面图片
        /// <summary>
        /// These statics are shared by every request in the application. imgIndex therefore keeps
        /// rotating across calls and users rather than restarting per menu.
        /// </summary>
        static int imgIndex = 0;

        static List<string> ProgramImgs = new List<string>();
        static List<string> RandomImgs = new List<string>();
        static int maxImgIndex = 0;

        /// <summary>
        /// Fills the static lists with full file names, including .png, from the Program and random
        /// folders. maxImgIndex is the number of random images, which getMenus uses as the rotation
        /// length.
        /// </summary>
        static void setProgramImgs()
        {
            string[] files = Directory.GetFiles(HttpContext.Current.Request.PhysicalApplicationPath + "/EIPPAD/images/Program/", "*.png");
            foreach (string file in files)
            {
                ProgramImgs.Add(Path.GetFileName(file));
            }

            files = Directory.GetFiles(HttpContext.Current.Request.PhysicalApplicationPath + "/EIPPAD/images/random/", "*.png");
            foreach (string file in files)
            {
                RandomImgs.Add(Path.GetFileName(file));
            }

            ProgramImgs.Sort();
            RandomImgs.Sort();

            maxImgIndex = RandomImgs.Count;
        }
        #endregion

        #region 获取菜单Table
        /// <summary>
        /// Page method that returns HTML for a submenu panel. The pid wizard_pid yields the
        /// top-level wizard grid; otherwise, when tbName is apmenu, it yields the items under menu
        /// pid. Any other combination returns an empty string.
        /// </summary>
        [WebMethod]
        public static string getMenus(string pid, string tbName)
        {
            // The lists are loaded on the first call and not rescanned while ProgramImgs holds
            // entries, so icons added later are not picked up. The lock keeps a concurrent first
            // call from reading them half loaded.
            lock (ProgramImgs)
            if (ProgramImgs.Count == 0)
                setProgramImgs();

            StringBuilder sbHtml = new StringBuilder();

            // num counts the cells in the current table row, and num2 counts items emitted so far.
            int num = 0;
            int num2 = 0;

            if (pid == "wizard_pid")//第一级
            {
                // Collects the apmodel wizard rows once per system the user may see. A row is kept
                // when its comma-separated doc list contains that system's pid, compared in lower
                // case.
                DataRow[] rows = Business.GetSysMenuDataRow(Business.Userid);
                // Clone copies the apmodel schema, including any primary key, without the data.
                // Rows.Find below searches on that key, using the pgid value, so each wizard
                // appears once even when it matches several systems.
                DataTable dtMenu = iXmlProvider.GetDataTable("apmodel").Clone();
                foreach (DataRow row in rows)
                {
                    DataRow[] rowGeneral = iXmlProvider.SelectRecords("apmodel", "codept='st' and doc<>'' and isdisplay='1'", "porder desc");
                    if (rowGeneral != null)
                    {
                        foreach (DataRow drapmodel in rowGeneral)
                        {
                            string[] strmodels = drapmodel["doc"].ToString().ToLower().Split(',');
                            if (dtMenu.Rows.Find(drapmodel["pgid"].ToString()) == null && Array.IndexOf(strmodels, row["pid"].ToString().ToLower()) > -1)
                                dtMenu.ImportRow(drapmodel);
                        }
                    }
                }


                sbHtml.Append("<table class='submenutable' id='SubTable_" + pid + "' border=0 cellspadding=0 cellspacing=0 align='center' width=\"100%\" >");
                sbHtml.Append("<tr><td><table border=0 cellspadding=0 cellspacing=0 align='left'  >");

                foreach (DataRow drQry in dtMenu.Rows)
                {
                    // imgIndex is advanced before use and wrapped. With 3 random images,
                    // successive items use 1, 2, 0, 1. It is read modulo the count, as a parallel
                    // request may advance it past the end before it wraps.
                    imgIndex++;
                    num2++;

                    if (imgIndex >= maxImgIndex)
                        imgIndex = 0;

                    // The lookup adds .png because ProgramImgs holds full file names. It is an
                    // exact, case-sensitive list match, and here it is keyed by the row's pid.
                    int index = ProgramImgs.IndexOf(drQry["pid"].ToString()+".png");
                    string img1 = "images/" + ((index == -1) ? "random/" + RandomImgs[imgIndex % maxImgIndex] : "program/" + ProgramImgs[index]);

                    string scLink = iMessage.GetString("wizard_pid");
                    scLink += ">>";
                    string scLink2 = "javascript:loadpg('../common/" + ModularService.GetPgHandle("st") + "','" + drQry["pgid"] + "','" + iMessage.GetTitle(drQry["titlekey"].ToString(), drQry["name"].ToString()).Replace("\\", "\\\\").Replace("'", "\\'") + "',";
                    // The fourth loadpg argument is a breadcrumb: the text for wizard_pid, then
                    // >>, then the wizard title. It is escaped the same way as the title argument.
                    scLink2 += "'" + (scLink + iMessage.GetTitle(drQry["titlekey"].ToString(), drQry["name"].ToString())).Replace("\\", "\\\\").Replace("'", "\\'") + "')";

                    if (num == 0)//第一列
                    {
                        sbHtml.Append("<tr >");
                    }
                    sbHtml.Append("<td onclick=\"" + scLink2 + "\"><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% class='outsubMenu2'>");
                    // Items whose isdisplay is 0 are drawn in green. With the filter above, which
                    // keeps only isdisplay='1', that style is not reached in this branch.
                    sbHtml.Append("<tr><td " + (drQry["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=\"center\" alt='" + iMessage.GetTitle(drQry["titlekey"].ToString(), drQry["name"].ToString()) + "'><img src='" + img1 + "' style='width:64px;height:64px' border=0 /></td></tr><tr><td align=\"center\">" + iMessage.GetTitle(drQry["titlekey"].ToString(), drQry["name"].ToString()) + "</td></tr>");
                    sbHtml.Append("</table></td>");

                    num++;

                    // A row closes after 8 cells or at the last item. Ten items give a row of 8
                    // and a row of 2, the second closed when num2 reaches 10.
                    if (num == 8 || num2 == dtMenu.Rows.Count)
                    {
                        sbHtml.Append("</tr>");
                        num = 0;
                    }
                }

                sbHtml.Append("</table></td></tr></table>");

                dtMenu.Dispose();
            }
            else
            {
                // Submenu items are fetched by GetSubMenuDataRow with an empty apmenucode. The
                // outer wrapper rows are added only when there is at least one item, so an empty
                // menu returns just an empty table.
                if (tbName == "apmenu")//第二级
                {
                    string apmenucode = "";
                    sbHtml.Append("<table class='submenutable' id='SubTable_" + pid + "' border=0 cellspadding=0 cellspacing=0 align='center'  >");//自动计算行列
                    num = 0;
                    num2 = 0;

                    DataRow[] rows = Business.GetSubMenuDataRow(Business.Userid, pid, apmenucode);
                    if (rows.Length > 0)
                    {
                        sbHtml.Append("<tr><td>");
                        sbHtml.Append("<table border=0 cellspadding=0 cellspacing=0 align='left'  >");
                        num = 0;
                    }

                    foreach (DataRow row in rows)
                    {
                        imgIndex++;
                        num2++;

                        if (imgIndex >= maxImgIndex)
                            imgIndex = 0;

                        // Unlike the wizard branch, the program image here is looked up by pgid.
                        int index = ProgramImgs.IndexOf(row["pgid"].ToString()+".png");
                        string img1 = "images/" + ((index == -1) ? "random/" + RandomImgs[imgIndex % maxImgIndex] : "program/" + ProgramImgs[index]);

                        // The item's process row supplies the first breadcrumb part. Its title is
                        // followed by >>, then the menu code's name and >> when that name is
                        // non-empty, then the item title.
                        DataRow drapmodel = iXmlProvider.SelectSingleRecordRunTime("approcess", "", row["pid"].ToString());
                        string scLink = iMessage.GetTitle(drapmodel["titlekey"].ToString(), drapmodel["name"].ToString());
                        drapmodel = null;
                        scLink += ">>";

                        // GetMenuCodeString returns a lookup for the process, which is indexed by
                        // the row's apmenucode to get a display name.
                        string scMenuNameCode = Business.GetMenuCodeString(row["pid"].ToString())[row["apmenucode"].ToString()];
                        if (scMenuNameCode != "" && scMenuNameCode != null)
                        {
                            scLink += scMenuNameCode + ">>";
                        }

                        string scLink2 = "javascript:loadpg('../common/" + ModularService.GetPgHandle(row["codept"].ToString()) + "','" + row["pgid"] + "','" + iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()).Replace("\\", "\\\\").Replace("'", "\\'") + "',";
                        scLink2 += "'" + (scLink + iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString())).Replace("\\", "\\\\").Replace("'", "\\'") + "')";

                        if (num == 0)
                        {
                            sbHtml.Append("<tr >");
                        }
                        // A right click on the cell calls openContextMenu with the program id. The
                        // shortcut page methods below are the server side for that.
                        sbHtml.Append("<td onclick=\"" + scLink2 + "\" oncontextmenu=\"openContextMenu('" + row["pgid"] + "')\" style='cursor:pointer;width:100px;' valign=\"top\"><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% class='outsubMenu2'>");
                        sbHtml.Append("<tr><td " + (row["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=\"center\" alt='" + iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'><img src='" + img1 + "' style='width:64px;height:64px' border=0 /></td></tr><tr><td align=\"center\">" + iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "</td></tr>");

                        sbHtml.Append("</table></td>");

                        num++;
                        if (num == 8 || num2 == rows.Length)
                        {
                            sbHtml.Append("</tr>");
                            num = 0;
                        }
                    }
                    if (rows.Length > 0)
                    {
                        sbHtml.Append("</table></td></tr>");
                    }
                    sbHtml.Append("</table>");
                }
            }

            string strRet = sbHtml.ToString();
            sbHtml = null;

            return strRet;
        }
        #endregion

        #region 快捷方式设置
        /// <summary>
        /// Marks pgid as a shortcut for the current user. The delete runs first, in the same batch,
        /// so calling it twice still leaves a single row.
        /// </summary>
        [WebMethod]
        public static void setShortCut(string pgid)
        {
            // This delete does not test isshortcut, so any existing favorite row for the same
            // program and user is replaced by the shortcut row.
            string strUpdate = "delete from apfavorates where pgid='" + EscapeSql(pgid) + "' and userid='" + EscapeSql(Business.Userid) + "'";

            string compfld = ConfigurationManager.AppSettings["UserCompField"];

            // 由于公用表字段内容都一致，多公司更改影响太大,目前是先设置多公司数据库（UserCompField='compid'），主页面显示才区分公司
            if (!string.IsNullOrEmpty(compfld))
            {
                strUpdate += " and compid='" + EscapeSql(LoginUser.ApplicationId) + "'";
            }

            // compid is always written from ApplicationId, even when UserCompField is not set and
            // the delete above did not filter on it.
            strUpdate += ";insert into apfavorates(pgid,userid,isshortcut,compid) values('" + EscapeSql(pgid) + "','" + EscapeSql(Business.Userid) + "','1','" + EscapeSql(LoginUser.ApplicationId) + "')";

            BaseDataProvider iProvider = DbSelector.GetDbClass();
            iProvider.ExecuteSQL(strUpdate);
            iProvider.Disconnect();
            iProvider.Dispose();
        }

        [WebMethod]
        public static void delShortCut(string pgid)
        {
            // Removes only shortcut rows for this program and user, leaving other favorite rows in
            // place.
            string strUpdate = "delete from apfavorates where pgid='" + EscapeSql(pgid) + "' and userid='" + EscapeSql(Business.Userid) + "' and isshortcut='1'";

            string compfld = ConfigurationManager.AppSettings["UserCompField"];

            // 由于公用表字段内容都一致，多公司更改影响太大,目前是先设置多公司数据库（UserCompField='compid'），主页面显示才区分公司
            if (!string.IsNullOrEmpty(compfld))
            {
                strUpdate += " and compid='" + EscapeSql(LoginUser.ApplicationId) + "'";
            }

            BaseDataProvider iProvider = DbSelector.GetDbClass();
            iProvider.ExecuteSQL(strUpdate);
            iProvider.Disconnect();
            iProvider.Dispose();
        }


        /// <summary>
        /// Calls the ap_beforepgload database function with the program, user, company and
        /// language, and returns its scalar result as text. The call syntax differs for each
        /// supported database.
        /// </summary>
        [WebMethod]
        public static string beforepgload(string pgid)
        {
            string sql = "";
            switch (DbSelector.DataBaseType)
            {
                case DbSelector.DBType.PgSql:
                    sql = "select ap_beforepgload('" + EscapeSql(pgid) + "','" + EscapeSql(Business.Userid) + "','" + EscapeSql(Business.Compid) + "','" + EscapeSql(LoginUser.LanguageType) + "')";
                    break;
                case DbSelector.DBType.SQLServer:
                    sql = "exec ap_beforepgload '" + EscapeSql(pgid) + "','" + EscapeSql(Business.Userid) + "','" + EscapeSql(Business.Compid) + "','" + EscapeSql(LoginUser.LanguageType) + "'";
                    break;
                case DbSelector.DBType.Oracle:
                    sql = "exec ap_beforepgload('" + EscapeSql(pgid) + "','" + EscapeSql(Business.Userid) + "','" + EscapeSql(Business.Compid) + "','" + EscapeSql(LoginUser.LanguageType) + "')";
                    break;
            }


            string ret = "";
            // For a database type not listed above, sql stays empty and the method returns an
            // empty string without touching the database.
            if (!string.IsNullOrEmpty(sql))
            {
                BaseDataProvider iProvider = DbSelector.GetDbClass();
                ret = iProvider.ExecuteScalar(sql).ToString();
                iProvider.Disconnect();
                iProvider.Dispose();
            }

            return ret;
        }
        #endregion
    }
}
