/*
 * Builds the user's start page and answers its page-method calls. On the first request it fills
 * three bound lists: the programs on the tab named in TopClass (or the user's favourite shortcuts
 * when no tab is named), the system-menu bar, and the user's tabs. It also declares a client array
 * of every program ID the user has placed anywhere. The static WebMethods return HTML fragments of
 * icon grids for a clicked menu, and add or remove shortcut, tab and favourite rows with SQL built
 * from strings whose inputs pass through SqlText, HtmlAttr and JsAttr. The static icon list and
 * rotating icon index are shared by every getMenus call in the application.
 */
using System;
using System.Data;
using System.Configuration;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.IO;
using System.Web.Services;
using Belneren.Web.Business;
using Belneren.Web.Utility;


namespace EIPFREE
{
    public partial class MainMenu : System.Web.UI.Page
    {
        /// <summary>
        /// RegisterSystemConst runs on every request, postbacks included. The three bindings run
        /// only on the first load. Later refreshes of single lists go through RefreshBtn_Click and
        /// RefreshSubMenu_Click.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            iMessage.RegisterSystemConst(this);
            if (!IsPostBack)
            {
                bindDataList();
                GenerateOutLookBar();
                BindTab();
            }
        }

        /// <summary>
        /// Builds the pgid/imgid/name/title/hpstr rows shown in ProgramsDL, either from the
        /// selected tab or from the favourite shortcuts. It then runs a second query that feeds the
        /// client-side ShortCuts array.
        /// </summary>
        private void bindDataList()
        {
            System.Collections.ArrayList ImgCollection = new System.Collections.ArrayList();
            // Icon file names without extension act as keys. A program whose pgid equals a file
            // name gets that icon, and every other program takes the next icon in rotation.
            string[] imgFiles = System.IO.Directory.GetFiles(System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "/EIPFREE/images/Program/", "*.png");
            foreach (string imgFile in imgFiles)
            {
                ImgCollection.Add(System.IO.Path.GetFileNameWithoutExtension(imgFile));
            }
            imgFiles = null;

            DataTable programsTableList = new DataTable();
            programsTableList.Columns.Add(new DataColumn("pgid", typeof(string)));
            programsTableList.Columns.Add(new DataColumn("imgid", typeof(string)));
            programsTableList.Columns.Add(new DataColumn("name", typeof(string)));
            programsTableList.Columns.Add(new DataColumn("title", typeof(string)));
            programsTableList.Columns.Add(new DataColumn("hpstr", typeof(string)));

            // Rotation index over ImgCollection, used only for rows without their own icon. With
            // three icons, such rows get icons 0, 1, 2, 0, 1 and so on.
            int imgIndex = 0;
            string ShortCuts = "";

            Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
            // Only whether this setting is empty matters. When it holds any value, the favourites
            // query is also narrowed to the login's ApplicationId.
            string UserCompField = System.Configuration.ConfigurationManager.AppSettings["UserCompField"];
            string strSelect ="";
            //使用apTabProgram表
            if (TopClass.Text != "")
            {
                // A non-empty TopClass means a tab is selected, so only that tab's programs from
                // aptabprogram are listed. The tab ID goes through SqlText.
                strSelect = "select pgid from aptabprogram where userid='" + Belneren.Web.Business.Business.Userid + "' and tabid='" + SqlText(TopClass.Text) + "'";
            }
            else
            {
                // With no tab selected, the list falls back to the user's favourites flagged
                // isshortcut='1'.
                strSelect = "select * from apfavorates where userid='" + Belneren.Web.Business.Business.Userid + "' and isshortcut='1' ";
                if (!string.IsNullOrEmpty(UserCompField))
                {
                    strSelect += " and compid='" + LoginUser.ApplicationId + "'";
                }
            }
            DataView dataView = myDB.GetDataView(strSelect);
            foreach (System.Data.DataRowView data in dataView)
            {
                // Any exception while building one row is swallowed and only that program is left
                // out; the loop goes on with the next one. For example, ImgCollection[imgIndex]
                // throws when the Program folder holds no png and the pgid has no icon of its own.
                try
                {
                    DataRow dtrow = Belneren.Web.DataAccess.iXmlProvider.SelectDataRowProgramm(data["pgid"].ToString());
                    string programName = iMessage.GetTitle(dtrow["titlekey"].ToString(), dtrow["name"].ToString());
                    string image = "";
                    // Builds a javascript: link to loadpg with the page handle for the program's
                    // codept, the pgid, the display name, an empty image argument and true.
                    // Backslashes are doubled before quotes are escaped, because the reverse order
                    // would also double the backslash just placed before each quote. Example:
                    // a'b\c becomes a\'b\\c.
                    String Url = "javascript:loadpg('../common/" + Belneren.Web.DataAccess.ModularService.GetPgHandle(dtrow["codept"].ToString()) + "','" + dtrow["pgid"] + "','" + programName.Replace("\\", "\\\\").Replace("'", "\\'") + "',";
                    Url = Url + "'" + image + "',true)";
                    DataRow dataRow = programsTableList.NewRow();
                    dataRow["pgid"] = dtrow["pgid"];
                    // An icon named exactly like the pgid wins; otherwise the current rotation
                    // icon is taken and the index moves on.
                    if (ImgCollection.IndexOf(dtrow["pgid"]) > -1)
                    {
                        dataRow["imgid"] = dtrow["pgid"];
                    }
                    else
                    {
                        dataRow["imgid"] = ImgCollection[imgIndex];
                        imgIndex++;
                    }
                    dataRow["name"] = programName;
                    dataRow["title"] = programName;
                    dataRow["hpstr"] = Url;
                    programsTableList.Rows.Add(dataRow);

                    // The wrap check runs after the increment, so the next row always sees an
                    // index between 0 and Count-1. With three icons, using index 2 raises it to 3,
                    // which resets it to 0.
                    if (imgIndex >= ImgCollection.Count)
                    {
                        imgIndex = 0;
                    }
                }
                catch
                {
                }
            }
            dataView.Dispose();

            ProgramsDL.DataSource = programsTableList;
            ProgramsDL.DataBind();
            programsTableList.Dispose();

            // Collects the user's program IDs from every tab and from all shortcuts. This runs
            // regardless of TopClass and without the compid filter. Union all keeps duplicates, so
            // a program that is both on a tab and a shortcut appears twice.
            strSelect = "select pgid from aptabprogram where userid='" + Belneren.Web.Business.Business.Userid + "' ";
            strSelect += " union all ";
            strSelect += "select pgid from apfavorates where userid='" + Belneren.Web.Business.Business.Userid + "' and isshortcut='1'";
            dataView = myDB.GetDataView(strSelect);
            foreach (DataRowView data in dataView)
            {
                if (!string.IsNullOrEmpty(ShortCuts))
                {
                    ShortCuts += ",";
                }
                // Each ID is uppercased, wrapped in double quotes and comma-joined. IDs ab and cd
                // give "AB","CD", which becomes the element list of the array.
                ShortCuts += "\"" + data["pgid"].ToString().ToUpper() + "\"";
            }
            // The one connection serves both queries and is closed only after the second. The list
            // is then declared as the client array ShortCuts against UpdatePanel1, so with partial
            // rendering it is sent again when that panel updates.
            myDB.Disconnect();
            myDB.Dispose();
            //强制全局数组变量ShortCuts = strJavaScriptArray,
            ScriptManager.RegisterArrayDeclaration(UpdatePanel1, "ShortCuts", ShortCuts);
        }

        /// <summary>
        /// One query over aptab feeds both TopRepeater and RepeaterContectMenu. The tab bar and the
        /// right-click menu therefore list the same tabs in the same order. The query has no ORDER
        /// BY, so that order is whatever the database returns.
        /// </summary>
        private void BindTab()
        {
            Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
            string iSelect = "select tabid,tabtitle from aptab where userid='" + Belneren.Web.Business.Business.Userid + "'";
            DataView vw = myDB.GetDataView(iSelect);
            TopRepeater.DataSource = vw;
            TopRepeater.DataBind();
            //右击
            RepeaterContectMenu.DataSource = vw;
            RepeaterContectMenu.DataBind();

            myDB.Disconnect();
            myDB.Dispose();
        }

        /// <summary>
        /// 绑定下面的二级菜单
        /// </summary>
        private void GenerateOutLookBar()
        {
            // Icons here come from the projects folder and are keyed by file name, as in
            // bindDataList. The menu list gets an optional wizard entry first, then one entry per
            // SYS menu row, with the GEN row limited to the manager user.
            System.Collections.ArrayList ImgCollection = new System.Collections.ArrayList();
            string[] imgFiles = System.IO.Directory.GetFiles(System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "/EIPFREE/images/projects/", "*.png");
            foreach (string imgFile in imgFiles)
            {
                ImgCollection.Add(System.IO.Path.GetFileNameWithoutExtension(imgFile));
            }
            imgFiles = null;
            DataTable menuTableList = new DataTable();
            menuTableList.Columns.Add(new DataColumn("pgid", typeof(string)));
            menuTableList.Columns.Add(new DataColumn("imgid", typeof(string)));
            menuTableList.Columns.Add(new DataColumn("name", typeof(string)));
            menuTableList.Columns.Add(new DataColumn("title", typeof(string)));
            menuTableList.Columns.Add(new DataColumn("hpstr", typeof(string)));

            DataRow[] dtrs = null;

            // When GetSysMenuDataRow yields null, both the wizard scan and the binding are
            // skipped, so MenuDL stays unbound.
            dtrs = Business.GetSysMenuDataRow(Business.Userid);//得到SYS菜单
            bool IsWizard = false;
            if (dtrs != null)
            foreach (DataRow subdtr in dtrs)
            {
                // The program table is fetched again for each menu row.
                DataTable programTable = Belneren.Web.DataAccess.iXmlProvider.GetDataTableProgramm();
                // The LIKE filter is coarse: appending a comma to doc and matching '%pid,%' also
                // hits IDs that merely end with pid. The split below makes the exact, lower-cased
                // check. Example: doc ABC,XYZ with pid BC passes the filter, since ABC,XYZ,
                // contains BC, but the split gives abc and xyz, so it does not count.
                System.Data.DataRow[] drs = programTable.Select("codept='st' and doc<>'' and doc+',' like '%" + subdtr["pid"].ToString() + ",%' and isdisplay='1'", "porder desc");
                if (drs != null)
                {
                    foreach (DataRow dr in drs)
                    {
                        //是否有启动向导
                        if (Array.IndexOf(dr["doc"].ToString().ToLower().Split(','), subdtr["pid"].ToString().ToLower()) > -1)
                        {
                            IsWizard = true;
                            // The break leaves only the inner loop. The outer loop keeps running,
                            // but IsWizard never returns to false once set.
                            break;
                        }
                    }
                }
            }
            int imgIndex = 0;
            if (dtrs != null)
            {
                //向导菜单，如果没有直接忽略
                DataRow dtrow1 = null;
                // The wizard entry is added before all menu rows, so it is listed first. Its click
                // calls locationSys('wizard_pid'), which getMenus handles as its own mode.
                if (IsWizard == true)
                {
                    string Url1 = "locationSys('wizard_pid')";
                    dtrow1 = menuTableList.NewRow();
                    dtrow1["pgid"] = "wizard_pid";
                    if (ImgCollection.IndexOf("wizard_pid") > -1)
                    {
                        dtrow1["imgid"] = "wizard_pid";
                    }
                    else
                    {
                        // This line throws, uncaught, when the projects folder holds no png and no
                        // wizard_pid icon exists, because index 0 of an empty list is read.
                        dtrow1["imgid"] = ImgCollection[imgIndex];
                        imgIndex++;
                    }
                    if (imgIndex >= ImgCollection.Count)
                    {
                        imgIndex = 0;
                    }
                    dtrow1["name"] = iMessage.GetString("wizard_pid");
                    dtrow1["title"] = dtrow1["name"];
                    dtrow1["hpstr"] = Url1;
                    menuTableList.Rows.Add(dtrow1);
                }
                //其他菜单
                foreach (DataRow subdtr in dtrs)
                {
                    // The GEN row is added only when the current user ID equals ManagerUserID,
                    // compared case-insensitively. Other users never get it.
                    if ((subdtr["pid"].ToString() == "GEN"))
                    {
                        if ((Business.Userid.ToLower() == Business.ManagerUserID.ToLower()))
                        {
                            string Url = "locationSys('" + subdtr["pid"].ToString() + "')";
                            dtrow1 = menuTableList.NewRow();
                            dtrow1["pgid"] = subdtr["pid"];
                            if (ImgCollection.IndexOf(subdtr["pid"].ToString()) > -1)
                            {
                                dtrow1["imgid"] = subdtr["pid"].ToString();
                            }
                            else
                            {
                                dtrow1["imgid"] = ImgCollection[imgIndex];
                                imgIndex++;
                            }
                            if (imgIndex >= ImgCollection.Count)
                            {
                                imgIndex = 0;
                            }
                            dtrow1["name"] = Belneren.Web.Utility.iMessage.GetTitle(subdtr["titlekey"].ToString(), subdtr["name"].ToString());
                            dtrow1["title"] = dtrow1["name"];
                            dtrow1["hpstr"] = Url;
                            menuTableList.Rows.Add(dtrow1);
                        }
                    }
                    else
                    {
                        // Every other menu row is built the same way: a locationSys call with its
                        // pid, its own icon or the next one in rotation, and its localized title.
                        string Url = "locationSys('" + subdtr["pid"].ToString() + "')";
                        dtrow1 = menuTableList.NewRow();
                        dtrow1["pgid"] = subdtr["pid"];
                        if (ImgCollection.IndexOf(subdtr["pid"].ToString()) > -1)
                        {
                            dtrow1["imgid"] = subdtr["pid"].ToString();
                        }
                        else
                        {
                            dtrow1["imgid"] = ImgCollection[imgIndex];
                            imgIndex++;
                        }
                        if (imgIndex >= ImgCollection.Count)
                        {
                            imgIndex = 0;
                        }
                        dtrow1["name"] = Belneren.Web.Utility.iMessage.GetTitle(subdtr["titlekey"].ToString(), subdtr["name"].ToString());
                        dtrow1["title"] = dtrow1["name"];
                        dtrow1["hpstr"] = Url;
                        menuTableList.Rows.Add(dtrow1);
                    }
                }
                // Binding sits inside the null check, so MenuDL is bound only when SYS menu rows
                // were returned.
                MenuDL.DataSource = menuTableList;
                MenuDL.DataBind();
            }
        }

        #region ProgramImgs
        //ProgramImgs 应用程序图标集合
        private static int imgIndex = 0;
        /// <summary>
        /// Static state is shared by all getMenus calls in the application. ProgramImgs is filled
        /// lazily by setProgramImgs. imgIndex carries over between calls, so successive menus start
        /// at different icons.
        /// </summary>
        private static System.Collections.ArrayList ProgramImgs = new System.Collections.ArrayList();
        #endregion

        //获取应用程序图标
        private static void setProgramImgs()
        {
            // Unlike bindDataList, this keeps the full file name with its extension, because
            // getMenus appends it directly to an img src path.
            string[] imgFiles = System.IO.Directory.GetFiles(System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "/EIPFREE/images/Program/", "*.png");
            foreach (string imgFile in imgFiles)
            {
                ProgramImgs.Add(System.IO.Path.GetFileName(imgFile));
            }
            imgFiles = null;
            // The list count is cached here; getMenus wraps imgIndex when it reaches this value.
            maxImgIndex = ProgramImgs.Count;
        }

        private static int maxImgIndex = 0;

        /// <summary>
        /// 根据菜单的ID得到下面的应用程序列表菜单
        /// </summary>
        /// <param name="pid">菜单id</param>
        /// <returns>html字符串</returns>
        [WebMethod]
        public static string getMenus(string pid, string tbName, string apMenuCode)
        {
            // Three modes. A pid of wizard_pid lists the startup-wizard programs; tbName apmenu
            // returns a program grid plus a menu-code list; tbName apmodel returns a grid filtered
            // by apMenuCode. Any other tbName returns an empty string.
            System.Text.StringBuilder apMenuTable = new System.Text.StringBuilder();
            int RowCount = 0;
            int RowIndex = 0;

            // The icon list loads on first use. If the folder has no png, the list stays empty and
            // the load repeats on every call.
            if (ProgramImgs.Count == 0)
            {
                setProgramImgs();
            }

            if (pid == "wizard_pid")
            {
                //得到SYS菜单下对应的启动向导项
                DataRow[] dtrs = Belneren.Web.Business.Business.GetSysMenuDataRow(Belneren.Web.Business.Business.Userid);
                // Clone copies the columns and primary key without rows. This gives an empty table
                // of the same shape to collect matches in, and the Rows.Find below relies on that
                // key.
                DataTable dts = Belneren.Web.DataAccess.iXmlProvider.GetDataTable("apmodel");
                dts = dts.Clone();
                foreach (DataRow subdtr in dtrs)
                {
                    DataRow[] drswizards = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apmodel", "codept='st' and doc<>'' and isdisplay='1'", "porder desc");
                    if (drswizards != null)
                    {
                        foreach (DataRow dr in drswizards)
                        {
                            String[] names = dr["doc"].ToString().ToLower().Split(',');
                            // A program is imported once even if its doc names several SYS menus.
                            // The split makes the pid match exact rather than a substring match.
                            if (dts.Rows.Find(dr["pgid"].ToString()) == null && Array.IndexOf(names, subdtr["pid"].ToString().ToLower()) > -1)
                            {
                                dts.ImportRow(dr);
                            }
                        }
                    }
                }
                // pid is HTML-encoded because it sits inside a quoted id attribute.
                apMenuTable.Append("<table class='submenutable' id='SubTable_" + HtmlAttr(pid) + "' border=0 cellspadding=0 cellspacing=0 align='center' width=\"100%\" >");
                apMenuTable.Append("<tr><td><table border=0 cellspadding=0 cellspacing=0 align='left' class='submenutable_in'  >");

                foreach (DataRow dr in dts.Rows)
                {
                    // The index is raised before use. With five icons and imgIndex at 0, the first
                    // item gets icon 1, and reaching 5 wraps it to 0. If no icons were loaded,
                    // maxImgIndex is 0, the index resets to 0 and ProgramImgs[0] throws.
                    imgIndex++;
                    RowCount++;
                    if (imgIndex >= maxImgIndex)
                    {
                        imgIndex = 0;
                    }
                    string image = "images/program/" + ProgramImgs[imgIndex];
                    // The breadcrumb is the localized wizard label, then >>, then the program
                    // title. It is passed as loadpg's fourth argument.
                    string Url2 = Belneren.Web.Utility.iMessage.GetString("wizard_pid");
                    Url2 += ">>";
                    // Titles go through JsAttr because they sit inside a JavaScript string, which
                    // itself sits inside a double-quoted onclick attribute.
                    string Url = "javascript:loadpg('../common/" + Belneren.Web.DataAccess.ModularService.GetPgHandle("st") + "','" + dr["pgid"] + "','" + JsAttr(Belneren.Web.Utility.iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString())) + "',";
                    Url = Url + "'" + JsAttr(Url2 + (Belneren.Web.Utility.iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString()))) + "')";
                    if ((RowIndex == 0))
                    {
                        apMenuTable.Append("<tr >");
                    }
                    apMenuTable.Append("<td onclick=\"" + Url + "\"><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% class='outsubMenu2'>");
                    // Cells for rows whose isdisplay is 0 are drawn in green.
                    apMenuTable.Append("<tr><td " + (dr["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=\"center\" alt='" + (Belneren.Web.Utility.iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString())) + "'><img src='" + image + "' style='width:64px;height:64px' border=0 /></td></tr><tr><td align=\"center\">");
                    apMenuTable.Append(Belneren.Web.Utility.iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString()) + "</td></tr>");
                    apMenuTable.Append("</table></td>");

                    RowIndex++;
                    // Rows hold eight cells. The last, partial row is closed when RowCount reaches
                    // the total. With ten items, the first tr closes after item 8 and the second
                    // after item 10, when RowIndex is 2.
                    if ((RowIndex == 8 || RowCount == dts.Rows.Count))
                    {
                        apMenuTable.Append("</tr>");
                        RowIndex = 0;
                    }
                }
                apMenuTable.Append("</table></td></tr></table>");
                dts.Dispose();
                return apMenuTable.ToString();
            }
            if (tbName == "apmenu")
            {
                // GetMenuCodeString gives menu-code names keyed by code for this pid.
                System.Collections.Specialized.NameValueCollection myCol = Belneren.Web.Business.Business.GetMenuCodeString(pid);
                string firstcode = "";
                string firstname = "";
                string findsql = "";
                string apTable = "<table border=\"0\" cellpadding=\"0\" cellspacing=\"0\" id=\"" + HtmlAttr(pid) + "_apmenu\" >";
                if (myCol.Count > 0)
                {
                    // The first code is the default selection and gets menu_bg2; every other code
                    // gets menu_bg1. findsql excludes each other listed code, so the grid shows
                    // rows of the first code plus rows whose code is not listed. Codes A, B, C
                    // give apmenucode<>'B' and apmenucode<>'C'.
                    firstcode = myCol.AllKeys[0];
                    firstname = myCol[firstcode];
                    foreach (string k in myCol.AllKeys)
                    {
                        if (firstcode != k)
                        {
                            if (findsql != "")
                            {
                                findsql += " and ";
                            }
                            findsql += "apmenucode<>'" + k + "'";
                            apTable += "<tr><td id=\"" + HtmlAttr(pid) + "_" + k + "\" style=\"background-image:url(images/menu_bg1.gif);width:102px;height:48px;cursor:pointer\" onclick=\"clickSubMenu('" + JsAttr(pid) + "','" + k + "')\" >&nbsp;&nbsp;&nbsp;&nbsp;" + myCol[k] + "</td></tr>";
                        }
                        else
                        {
                            apTable += "<tr><td id=\"" + HtmlAttr(pid) + "_" + k + "\" style=\"background-image:url(images/menu_bg2.gif);width:102px;height:48px;cursor:pointer\" onclick=\"clickSubMenu('" + JsAttr(pid) + "','" + k + "')\" >&nbsp;&nbsp;&nbsp;&nbsp;" + myCol[k] + "</td></tr>";
                        }
                    }
                }
                else
                {
                    // With no codes, a single entry labelled none_code with an empty code is
                    // shown. findsql stays empty, so no code filter is applied.
                    firstcode = "";
                    firstname = iMessage.GetString("none_code");
                    apTable += "<tr><td style=\"background-image:url(images/menu_bg1.gif);width:102px;height:48px;cursor:pointer\" onclick=\"clickSubMenu('" + JsAttr(pid) + "','" + firstcode + "')\" >&nbsp;&nbsp;&nbsp;&nbsp;" + firstname + "</td></tr>";
                }
                apTable += "</table>";
                apMenuTable.Append("<table class='submenutable' id='SubTable_" + HtmlAttr(pid) + "' border=0 cellspadding=0 cellspacing=0 align='center'  >");
                RowIndex = 0;
                RowCount = 0;
                DataRow[] dts;
                // findsql is passed on as the extra filter for this user's rows under pid.
                dts = Belneren.Web.Business.Business.GetSubMenuDataRow(Belneren.Web.Business.Business.Userid, pid, findsql);

                // The inner table is opened only when there are rows, and closed under the same
                // condition further down. An empty result gives a bare outer table.
                if (dts.Length > 0)
                {
                    apMenuTable.Append("<tr><td>");
                    apMenuTable.Append("<table border=0 cellspadding=0 cellspacing=0 align='left' class='submenutable_in'   >");
                    RowIndex = 0;
                }
                foreach (DataRow dataRow in dts)
                {
                    imgIndex++;
                    RowCount++;
                    if (imgIndex >= maxImgIndex)
                    {
                        imgIndex = 0;
                    }
                    string image = "images/program/" + ProgramImgs[imgIndex];
                    // The breadcrumb is built from the approcess record for the row's pid: process
                    // title, >>, the menu-code name, >>, the program title, for example
                    // Sales>>Orders>>Entry. The code-name step is dropped when that name is null
                    // or empty.
                    DataRow dr = Belneren.Web.DataAccess.iXmlProvider.SelectSingleRecordRunTime("approcess", "", dataRow["pid"].ToString());
                    string Url2 = Belneren.Web.Utility.iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString());
                    dr = null;
                    Url2 += ">>";
                    // The menu codes are looked up again for each row, keyed by the row's own pid.
                    string menuCurTextStr = Belneren.Web.Business.Business.GetMenuCodeString(dataRow["pid"].ToString())[dataRow["apmenucode"].ToString()];
                    if (menuCurTextStr != "" && menuCurTextStr != null)
                    {
                        menuCurTextStr += ">>";
                    }
                    string Url = "javascript:loadpg('../common/" + Belneren.Web.DataAccess.ModularService.GetPgHandle(dataRow["codept"].ToString()) + "','" + dataRow["pgid"] + "','" + JsAttr(Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString())) + "',";
                    Url = Url + "'" + JsAttr(Url2 + menuCurTextStr + (Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString()))) + "')";
                    if ((RowIndex == 0))
                    {
                        apMenuTable.Append("<tr >");
                    }
                    // Right-clicking a cell calls openContextMenu with its pgid.
                    apMenuTable.Append("<td onclick=\"" + Url + "\" oncontextmenu=\"openContextMenu('" + dataRow["pgid"] + "')\" style='cursor:pointer;width:100px;' valign=\"top\"><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% class='outsubMenu2'>");
                    apMenuTable.Append("<tr><td " + (dataRow["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=\"center\" alt='" + (Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString())) + "'><img src='" + image + "' style='width:64px;height:64px' border=0 /></td></tr><tr><td align=\"center\">");
                    apMenuTable.Append(Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString()) + "</td></tr>");
                    apMenuTable.Append("</table></td>");

                    RowIndex++;
                    if ((RowIndex == 8 || RowCount == dts.Length))
                    {
                        apMenuTable.Append("</tr>");
                        RowIndex = 0;
                    }
                }
                if (dts.Length > 0)
                {
                    apMenuTable.Append("</table></td></tr>");
                }
                apMenuTable.Append("</table>");
                // This marker separates the icon grid from the menu-code list within the one
                // returned string.
                apMenuTable.Append("__@@__@@__");
                apMenuTable.Append(apTable);
            }
            else if (tbName == "apmodel")
            {
                // apmodel mode returns only the grid, with no marker and no code list.
                string findsql = "";
                System.Collections.Specialized.NameValueCollection myCol = Belneren.Web.Business.Business.GetMenuCodeString(pid);
                // An empty apMenuCode lists rows matching none of pid's codes. Otherwise only the
                // given code is listed, quote-escaped. Codes A and B with an empty apMenuCode give
                // apmenucode<>'A' and apmenucode<>'B'.
                if (apMenuCode == "")
                {
                    foreach (string k in myCol.AllKeys)
                    {
                        if (findsql != "")
                        {
                            findsql += " and ";
                        }
                        findsql += "apmenucode<>'" + k + "'";
                    }
                }
                else
                {
                    findsql = "apmenucode='" + SqlText(apMenuCode) + "'";
                }
                DataRow[] dts;
                dts = Belneren.Web.Business.Business.GetSubMenuDataRow(Belneren.Web.Business.Business.Userid, pid, findsql);
                apMenuTable.Append("<table class='submenutable' id='SubTable_" + HtmlAttr(pid) + "' border=0 cellspadding=0 cellspacing=0 align='center'  >");
                RowIndex = 0;
                RowCount = 0;
                if (dts.Length > 0)
                {
                    apMenuTable.Append("<tr><td>");
                    apMenuTable.Append("<table border=0 cellspadding=0 cellspacing=0 align='left' class='submenutable_in'   >");
                    RowIndex = 0;
                }
                foreach (DataRow dataRow in dts)
                {
                    imgIndex++;
                    RowCount++;
                    if (imgIndex >= maxImgIndex)
                    {
                        imgIndex = 0;
                    }
                    string image = "images/program/" + ProgramImgs[imgIndex];
                    DataRow dr = Belneren.Web.DataAccess.iXmlProvider.SelectSingleRecordRunTime("approcess", "", dataRow["pid"].ToString());
                    string Url2 = Belneren.Web.Utility.iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString());
                    dr = null;
                    Url2 += ">>";
                    string menuCurTextStr = Belneren.Web.Business.Business.GetMenuCodeString(dataRow["pid"].ToString())[dataRow["apmenucode"].ToString()];
                    if (menuCurTextStr != "" && menuCurTextStr != null)
                    {
                        menuCurTextStr += ">>";
                    }
                    string Url = "javascript:loadpg('../common/" + Belneren.Web.DataAccess.ModularService.GetPgHandle(dataRow["codept"].ToString()) + "','" + dataRow["pgid"] + "','" + JsAttr(Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString())) + "',";
                    Url = Url + "'" + JsAttr(Url2 + menuCurTextStr + (Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString()))) + "')";
                    if ((RowIndex == 0))
                    {
                        apMenuTable.Append("<tr >");
                    }
                    apMenuTable.Append("<td onclick=\"" + Url + "\" oncontextmenu=\"openContextMenu('" + dataRow["pgid"] + "')\" style='cursor:pointer;width:100px;' valign=\"top\"><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% class='outsubMenu2'>");
                    apMenuTable.Append("<tr><td " + (dataRow["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=\"center\" alt='" + (Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString())) + "'><img src='" + image + "' style='width:64px;height:64px' border=0 /></td></tr><tr><td align=\"center\">");
                    apMenuTable.Append(Belneren.Web.Utility.iMessage.GetTitle(dataRow["titlekey"].ToString(), dataRow["name"].ToString()) + "</td></tr>");
                    apMenuTable.Append("</table></td>");

                    RowIndex++;
                    if ((RowIndex == 8 || RowCount == dts.Length))
                    {
                        apMenuTable.Append("</tr>");
                        RowIndex = 0;
                    }
                }
                if (dts.Length > 0)
                {
                    apMenuTable.Append("</table></td></tr>");
                }
                apMenuTable.Append("</table>");
            }
            // For a tbName other than apmenu or apmodel, nothing was appended, so the result is an
            // empty string.
            return apMenuTable.ToString();
        }

        /// <summary>
        /// Each branch deletes, then inserts, in one batch. A repeated call therefore leaves one
        /// row for this user and pgid rather than duplicates. The tab branch removes the program
        /// from every tab of the user before inserting it into tabId, so it moves the program.
        /// </summary>
        [WebMethod]
        public static void setShortCut(string pgid, string tabId)
        {
            string strExecSQL = "";
            if (string.IsNullOrEmpty(tabId))
            {
                // This delete is not limited to isshortcut, so any favourites row for the pgid is
                // replaced by a shortcut row. When UserCompField is set, the delete is also
                // narrowed to the login's compid.
                strExecSQL = "delete from apfavorates where pgid='" + SqlText(pgid) + "' and userid='" + Belneren.Web.Business.Business.Userid + "'";
                string UserCompField = System.Configuration.ConfigurationManager.AppSettings["UserCompField"];
                if (!string.IsNullOrEmpty(UserCompField))
                {
                    strExecSQL += " and compid='" + Belneren.Web.Business.LoginUser.ApplicationId + "'";
                    strExecSQL += ";insert into apfavorates(pgid,userid,isshortcut,compid) values('" + SqlText(pgid) + "','" + Belneren.Web.Business.Business.Userid + "','1','" + Belneren.Web.Business.LoginUser.ApplicationId + "')";
                }
                else
                {
                    strExecSQL += ";insert into apfavorates(pgid,userid,isshortcut) values('" + SqlText(pgid) + "','" + Belneren.Web.Business.Business.Userid + "','1')";
                }
                Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                myDB.ExecuteSQL(strExecSQL);
                myDB.Disconnect();
                myDB.Dispose();
            }
            else
            {
                strExecSQL = "delete from aptabprogram where pgid='" + SqlText(pgid) + "' and userid='" + Belneren.Web.Business.Business.Userid + "'";
                strExecSQL += ";insert into aptabprogram(pgid,userid,tabid) values('" + SqlText(pgid) + "','" + Belneren.Web.Business.Business.Userid + "','" + SqlText(tabId) + "')";
                Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                myDB.ExecuteSQL(strExecSQL);
                myDB.Disconnect();
                myDB.Dispose();
            }
        }
        /// <summary>
        /// The favourites branch removes only rows flagged isshortcut='1'. The tab branch removes
        /// the pgid from every tab of the user; tabId only chooses the branch.
        /// </summary>
        [WebMethod]
        public static void delShortCut(string pgid, string tabId)
        {
            string strExecSQL = "";
            if (string.IsNullOrEmpty(tabId))
            {
                strExecSQL = "delete from apfavorates where pgid='" + SqlText(pgid) + "' and userid='" + Belneren.Web.Business.Business.Userid + "' and "
                    + " isshortcut='1'";
                string UserCompField = System.Configuration.ConfigurationManager.AppSettings["UserCompField"];
                if (!string.IsNullOrEmpty(UserCompField))
                {
                    strExecSQL += " and compid='" + Belneren.Web.Business.LoginUser.ApplicationId + "'";
                }

                Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                myDB.ExecuteSQL(strExecSQL);
                myDB.Disconnect();
                myDB.Dispose();
            }
            else
            {
                strExecSQL = "delete from aptabprogram where pgid='" + SqlText(pgid) + "' and userid='" + Belneren.Web.Business.Business.Userid + "'";
                Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                myDB.ExecuteSQL(strExecSQL);
                myDB.Disconnect();
                myDB.Dispose();
            }
        }

        /// <summary>
        /// Calls ap_beforepgload as a function for Oracle and PostgreSQL, and as a procedure for
        /// SQL Server. It passes pgid, user, company and language, and returns the scalar result as
        /// text. Any other database type leaves selectStr empty, so no query runs and an empty
        /// string is returned.
        /// </summary>
        [WebMethod]
        public static string beforepgload(string pgid)
        {
            string selectStr = "";
            switch (Belneren.Web.DataAccess.DbSelector.DataBaseType)
            {
                case Belneren.Web.DataAccess.DbSelector.DBType.Oracle:
                    selectStr = "select ap_beforepgload('" + SqlText(pgid) + "','" + Belneren.Web.Business.Business.Userid + "','" + Belneren.Web.Business.Business.Compid + "','" + Belneren.Web.Business.LoginUser.LanguageType + "')";
                    break;

                case Belneren.Web.DataAccess.DbSelector.DBType.SQLServer:
                    selectStr = "exec ap_beforepgload '" + SqlText(pgid) + "','" + Belneren.Web.Business.Business.Userid + "','" + Belneren.Web.Business.Business.Compid + "','" + Belneren.Web.Business.LoginUser.LanguageType + "'";
                    break;

                case Belneren.Web.DataAccess.DbSelector.DBType.PgSql:
                    selectStr = "select ap_beforepgload('" + SqlText(pgid) + "','" + Belneren.Web.Business.Business.Userid + "','" + Belneren.Web.Business.Business.Compid + "','" + Belneren.Web.Business.LoginUser.LanguageType + "')";
                    break;
            }
            string retStr = "";
            if (!string.IsNullOrEmpty(selectStr))
            {
                Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                retStr = myDB.ExecuteScalar(selectStr).ToString();
                myDB.Disconnect();
                myDB.Dispose();
            }
            return retStr;
        }

        /// <summary>
        /// The tag chooses the action: mod renames and reorders a tab, del removes it, add inserts
        /// a new one. Every statement is scoped to the current user.
        /// </summary>
        [WebMethod]
        public static string modSubMenu(string tabid, string tabtitle, string taborder, string tag)
        {
            string strExecSQL = "";
            if (tag == "mod")
            {
                strExecSQL = "update aptab set tabtitle='" + SqlText(tabtitle) + "',taborder='" + SqlText(taborder) + "' where tabid='" + SqlText(tabid) + "' and userid='" + Belneren.Web.Business.Business.Userid + "'";
            }

            if (tag == "del")
            {
                // The tab's program links are deleted before the tab itself.
                strExecSQL = "delete from aptabprogram where tabid='" + SqlText(tabid) + "' and userid='" + Belneren.Web.Business.Business.Userid + "';delete from aptab where tabid='" + SqlText(tabid) + "' and userid='" + Belneren.Web.Business.Business.Userid + "'";
            }

            if (tag == "add")
            {
                // No tabid is supplied on insert; only title, order and user are written.
                strExecSQL = "insert into aptab(tabtitle,taborder,userid)values('" + SqlText(tabtitle) + "','" + SqlText(taborder) + "','" + Belneren.Web.Business.Business.Userid + "')";
            }

            if (strExecSQL != "")
            {
                Belneren.Web.DataAccess.BaseDataProvider myDB = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                myDB.ExecuteSQL(strExecSQL);
                myDB.Disconnect();
                myDB.Dispose();
            }
            // The tag is echoed back unchanged, whether or not any SQL ran. An unknown tag does
            // nothing.
            return tag;
        }

        /// <summary>
        /// Rebinds only the program list, using the current TopClass, which also re-declares the
        /// ShortCuts array.
        /// </summary>
        protected void RefreshBtn_Click(object sender, EventArgs e)
        {
            bindDataList();
        }

        /// <summary>
        /// Rebinds only the tab bar and the right-click tab list.
        /// </summary>
        protected void RefreshSubMenu_Click(object sender, EventArgs e)
        {
            BindTab();
        }

        /// <summary>
        /// 转义SQL字符串中的单引号
        /// </summary>
        private static string SqlText(string value)
        {
            // Doubles single quotes for use inside a quoted SQL literal, so O'Brien becomes
            // O''Brien. Null passes through, and the callers' string concatenation turns it into
            // an empty string.
            if (value == null)
            {
                return value;
            }
            return value.Replace("'", "''");
        }

        /// <summary>
        /// HTML-encodes the value and makes sure a single quote becomes &amp;#39;, so it can sit
        /// inside single-quoted attributes such as id='SubTable_...'.
        /// </summary>
        private static string HtmlAttr(string value)
        {
            if (value == null)
            {
                return value;
            }
            return HttpUtility.HtmlEncode(value).Replace("'", "&#39;");
        }

        /// <summary>
        /// First escapes backslash, quote, CR and LF for a single-quoted JavaScript string, then
        /// HTML-encodes the result, because the script sits inside an HTML attribute that the
        /// browser decodes before running it. Example: a'b becomes a\'b, then a\&amp;#39;b, and the
        /// browser decodes that back to a\'b.
        /// </summary>
        private static string JsAttr(string value)
        {
            if (value == null)
            {
                return value;
            }
            return HtmlAttr(value.Replace("\\", "\\\\").Replace("'", "\\'").Replace("\r", "\\r").Replace("\n", "\\n"));
        }
    }
}
