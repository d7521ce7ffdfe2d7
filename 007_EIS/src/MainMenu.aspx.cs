/*
 * Code-behind for the main menu page. On first load it reads the user's name, company name,
 * message count and desktop settings into public fields, then builds the top-level menu headers
 * and the list of pending workflow items. Submenu HTML is not rendered with the page: the static
 * web method getMenus builds it on request for a header id such as a menu pid or "wizard_pid".
 * LogOut and RemeberHistory are further page methods, for sign-out and for keeping a short
 * per-user list of opened programs. The static image fields are shared by every request in the
 * application, so icon choice in getMenus depends on earlier calls.
 */
using System;
using System.Configuration;
using System.Data;
using System.IO;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Drawing;
using System.Web.Services;

using Belneren.Web.Business;
using Belneren.Web.DataAccess;


namespace EIS
{
    public partial class MainMenu : System.Web.UI.Page
    {
        /// <summary>
        /// Rotating position into ProgramImgs. It is static, so all users and requests advance the
        /// same counter, and a program does not keep the same icon from call to call.
        /// </summary>
        static int imgIndex=0;
        /// <summary>
        /// File names, not paths, of the png icons under EIS/images/Program, as filled by
        /// setProgramImgs.
        /// </summary>
        static System.Collections.ArrayList ProgramImgs = new System.Collections.ArrayList();
        /// <summary>
        /// Kept equal to ProgramImgs.Count by setProgramImgs and used as the wrap-around bound for
        /// imgIndex.
        /// </summary>
        static int maxImgIndex=0;
        public string  desktop = "";
        /// <summary>
        /// Message count for the current user, kept as text; it stays "0" until Page_Load or
        /// RefreshAlertBtn_Click sets it.
        /// </summary>
        public string Alerts = "0";
        public string UserName = "";
        public string dsType = "";
        public string HelpUrl = "";
        public string CompShortName = "";
        /// <summary>
        /// Pending-item count wrapped in parentheses, for example "(3)", set by LoadHID.
        /// </summary>
        public string NoHids = "";
        /// <summary>
        /// Defaults to "1" and is replaced only when the DeskTopH query returns a non-DBNull value.
        /// </summary>
        public string CloseFrontMemu = "1";

        protected void Page_Load(object sender, EventArgs e)
        {
            // All loading happens on the first request only. Postbacks from the refresh buttons
            // update just the part they handle.
            if (!IsPostBack)
            {
                Belneren.Web.Utility.iMessage.RegisterSystemConst(this);
                Belneren.Web.DataAccess.BaseDataProvider Db = Belneren.Web.DataAccess.DbSelector.GetDbClass();

                string sql = EisShare.UserNameSQL();
                object OBJ = Db.ExecuteScalar(sql);
                // Each scalar result is checked against DBNull before it is cast, so a null column
                // leaves the field's default in place.
                if (!(OBJ is System.DBNull))
                {
                    UserName = (string)OBJ;
                }
                OBJ = null;

                sql = EisShare.CompNameSQL();
                OBJ = Db.ExecuteScalar(sql);
                if (!(OBJ is System.DBNull))
                {
                    CompShortName = (string)OBJ;
                }
                OBJ = null;
                // Counts every apmessageh row addressed to the current user id.
                // RefreshAlertBtn_Click runs the same query again on demand.
                sql = "select count(*) from apmessageh where recempid='" + Belneren.Web.Business.Business.Userid + "'";
                OBJ = Db.ExecuteScalar(sql);
                if (!(OBJ is System.DBNull))
                {
                    Alerts = OBJ.ToString();
                }
                OBJ = null;

                sql = "select closefrontmenu from DeskTopH where userid='" + Belneren.Web.Business.Business.Userid + "'";
                OBJ = Db.ExecuteScalar(sql);
                if (!(OBJ is System.DBNull))
                {
                    CloseFrontMemu = (string)OBJ;
                }
                OBJ = null;

                sql = "select dstype from DeskTopH where userid='" + Belneren.Web.Business.Business.Userid + "'";
                OBJ = Db.ExecuteScalar(sql);
                if (!(OBJ is System.DBNull))
                {
                    dsType = (string)OBJ;
                }
                OBJ = null;


                // The connection is closed here because GenerateOutLookBar and LoadHID each open
                // their own provider.
                Db.Disconnect();
                Db.Dispose();
                desktop = System.Configuration.ConfigurationManager.AppSettings["DefaultDeskTop"];
                HelpUrl = System.Configuration.ConfigurationManager.AppSettings["HelpUrl"];

                this.Title = Belneren.Web.Utility.SystemSettings.GetSetting("longname");

                // Menu headers are built before LoadHID and before the role list is bound. None of
                // these steps reads the others' output.
                GenerateOutLookBar();
                LoadHID();

                sql = "select roleid,roleid||'('||rolename||')' as rolename from desktoprole order by roleid";
                dsRole.DataBind(sql, true);
                // Selects the role saved in DeskTopH.dstype, read above.
                dsRole.iValue = dsType;
                // The first list item's text is replaced by a fixed label after binding, whatever
                // text the bind gave it.
                dsRole.Items[0].Text = "自定義";
            }
        }

        /// <summary>
        /// Builds the pending-item list for RepeaterHid. Each row from EisShare.HIDSQL is kept only
        /// if iXmlProvider has a program definition for its programid, so rows without one are
        /// dropped from both the list and the count. Also called by RefreshHidBtn_Click to rebuild
        /// the list on postback.
        /// </summary>
        private void LoadHID()
        {
            DataTable dtable = new DataTable("aaa");
            // HID holds the display caption and Hpstr holds the target URL, despite the column
            // names.
            dtable.Columns.Add(new DataColumn("HID", typeof(string)));
            dtable.Columns.Add(new DataColumn("Hpstr", typeof(string)));


            string sql = "";
            sql = EisShare.HIDSQL();

            Belneren.Web.DataAccess.BaseDataProvider Db = Belneren.Web.DataAccess.DbSelector.GetDbClass();
            DataTable dt = Db.GetDataTable(sql);

            foreach (DataRow dr in dt.Rows)
            {
                DataRow row = Belneren.Web.DataAccess.iXmlProvider.SelectDataRowProgramm(dr["programid"].ToString());
                if (row != null)
                {
                    string codept = row["codept"].ToString();
                    string url = "../WorkFlow/CheckHandle.aspx?";
                    string caption = "";

                    // Example: programid P1, hid 42, compid C1 gives
                    // ../WorkFlow/CheckHandle.aspx?programid=P1&hid=42&compid=C1; the caption
                    // becomes name--uname.
                    url = url + "programid=" + dr["programid"].ToString() + "&hid=" + dr["hid"] + "&compid=" + dr["compid"];
                    caption = dr["name"] + "--" + dr["uname"];

                    DataRow NewRow = dtable.NewRow();
                    NewRow["HID"] = caption;
                    NewRow["Hpstr"] = url;
                    dtable.Rows.Add(NewRow);
                }
                row = null;
            }

            dt.Dispose();
            Db.Disconnect();
            Db.Dispose();


            RepeaterHid.DataSource = dtable;
            RepeaterHid.DataBind();

            // Counts only the rows actually added, not the rows the query returned.
            NoHids = "(" + dtable.Rows.Count.ToString() + ")";

            dtable.Dispose();
        }


        /// <summary>
        /// Turns a table cell into a clickable shortcut. The page type of pgid is mapped to a
        /// handle, and the cell's onclick calls the client loadpg function with that handle, the
        /// pgid and the name.
        /// </summary>
        private void loadpg(HtmlTableCell fav, string pgid, string pgname)
        {
            fav.InnerText = pgname;

            fav.Attributes["title"] = pgname;

            string pgphandle = ModularService.GetPageType(pgid);
            string path = "javascript:loadpg('" + ModularService.GetPgHandle(pgphandle) + "','" + pgid + "','" + pgname + "')";

            fav.Attributes["onclick"] = path;
        }



        /// <summary>
        /// Builds one header row in tbmainmenu for each system menu the current user can reach,
        /// plus an optional leading "wizard" header. Each header's onclick passes its id to
        /// showOutLookBarAnsyc. That id is the pid that getMenus later receives, and 'wizard_pid'
        /// selects getMenus' wizard branch. The headers carry no submenu content themselves.
        /// </summary>
        private void GenerateOutLookBar()
        {
            DataRow[] menurows = null;
            DataRow[] superRows = null;

            // Menu rows for the current user. The super user's rows are fetched only to collect
            // their pids.
            menurows = Belneren.Web.Business.Business.GetSysMenuDataRow(Belneren.Web.Business.Business.Userid);
            superRows = Belneren.Web.Business.Business.GetSysMenuDataRow(Belneren.Web.Business.Business.SuperUserID);
            System.Collections.Generic.List<string> superMenuPgs = new System.Collections.Generic.List<string>();

            if (superRows != null)
            {
                foreach (DataRow row in superRows)
                {
                    superMenuPgs.Add(row["pid"].ToString());
                }
            }

            //If Design Right, Show Template Designer
            int imgindex = 0;
            bool isdesign = false;
            bool isEdit = false;
            if (menurows != null)
            {
                // imgCount is the number of files in images/Project and only bounds imgindex. The
                // header icons themselves are named directly after the pid.
                DirectoryInfo dicinfo = new DirectoryInfo(Request.PhysicalApplicationPath + "/EIS/images/Project/");
                FileInfo[] fislinfo = dicinfo.GetFiles();
                int imgCount = fislinfo.Length;
                foreach (DataRow dr in menurows)
                {
                    DataRow[] rows = Belneren.Web.DataAccess.iXmlProvider.GetDataTableProgramm().Select("codept='st' and doc<>''  and isdisplay='1'", "porder desc");
                    if (rows != null)
                    {
                        foreach (DataRow row in rows)
                        {
                            // doc is a comma-separated pid list compared in lower case. For
                            // example, doc "A01,b02" becomes ["a01","b02"], which matches pid
                            // "B02".
                            string[] arrdoc = row["doc"].ToString().ToLower().Split(',');
                            if (Array.IndexOf(arrdoc, dr["pid"].ToString().ToLower()) > -1)
                            {
                                isdesign = true;
                                break;
                            }
                        }
                        if (isdesign)
                            break;
                        else
                        {
                            isdesign = true;
                            break;
                        }
                    }
                }
                // The wizard header is added before the regular menu headers, so it appears first
                // in tbmainmenu.
                if (isdesign)
                {
                    TableRow Projectrow = new TableRow();
                    TableCell Prjcell = new TableCell();
                    Prjcell.Attributes["background"] = "images/normalmenu.jpg";
                    // 'wizard_pid' is the same literal that getMenus tests for to build the wizard
                    // submenu.
                    Prjcell.Attributes["onclick"] = "showOutLookBarAnsyc(this,'wizard_pid')";
                    Prjcell.HorizontalAlign = HorizontalAlign.Left;
                    Prjcell.CssClass = "unselecttd";
                    string imgSource = "";
                    if (imgindex >= imgCount)
                        imgindex = 0;

                    imgSource = "images/project/wizard.png";

                    Prjcell.Text = "<table border=0 cellspadding=0 cellspacing=0 align='left' width=100% style='cursor:pointer'><tr><td width=20><img src='" + imgSource + "' width='18px' height='18px'/></td><td class='sysmenu' >" + Belneren.Web.Utility.iMessage.GetString("wizard_pid") + "</td><td width=8><img src='images/manudowng.gif'/></td></tr></table>";
                    Prjcell.Wrap = false;
                    Prjcell.Height = Unit.Pixel(24);
                    Projectrow.Cells.Add(Prjcell);
                    tbmainmenu.Rows.Add(Projectrow);
                    imgindex++;
                }

                foreach (DataRow row in menurows)
                {
                    TableRow Projectrow = new TableRow();
                    TableCell Prjcell = new TableCell();
                    Prjcell.Attributes["background"] = "images/normalmenu.jpg";
                    Prjcell.Attributes["onclick"] = "showOutLookBarAnsyc(this,'" + row["pid"].ToString() + "')";
                    Prjcell.HorizontalAlign = HorizontalAlign.Left;
                    Prjcell.CssClass = "unselecttd";
                    string imgSource = "";
                    if (imgindex >= imgCount)
                        imgindex = 0;

                    // Each menu header expects an icon file named after its pid, for example
                    // images/project/M01.png.
                    imgSource = "images/project/" + row["pid"].ToString() + ".png";

                    Prjcell.Text = "<table border=0 cellspadding=0 cellspacing=0 align='left' width=100% style='cursor:pointer'><tr><td width=20><img src='" + imgSource + "' width='18px' height='18px'/></td><td class='sysmenu' >" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "</td><td width=8><img src='images/manudowng.gif'/></td></tr></table>";
                    Prjcell.Wrap = false;
                    Prjcell.Height = Unit.Pixel(24);
                    Projectrow.Cells.Add(Prjcell);
                    tbmainmenu.Rows.Add(Projectrow);
                    imgindex++;
                }
                dicinfo = null;
                fislinfo = null;
                superMenuPgs = null;
                // Refreshes the static icon list after the headers are built, so later getMenus
                // calls start from the current folder contents.
                setProgramImgs();
               
            }

        }


        /// <summary>
        /// Adds one clickable row per submenu entry to subTB. When isSub is true, the rows go into
        /// a new nested table inside a hidden row appended to subTB instead. The imgIndex and
        /// maxImgIndex parameters hide the static fields of the same names, so icon rotation here
        /// changes only the local copies.
        /// </summary>
        private void generateTable(DataRow[] submenus, Table subTB, int imgIndex, int maxImgIndex, FileInfo[] ProgramFLs, bool isSub)
        {
            Table stTB = subTB;
            if (isSub)
            {
                stTB = new Table();
                stTB.BorderWidth = Unit.Pixel(0);
                stTB.CellPadding = 0;
                stTB.CellSpacing = 0;
                stTB.Width = Unit.Percentage(100);

                TableRow tr_st = new TableRow();
                TableCell tc_st = new TableCell();
                tc_st.Controls.Add(stTB);
                tr_st.Cells.Add(tc_st);
                // The wrapper row starts hidden. Showing it is left to client script.
                tr_st.Style.Add("display", "none");
                subTB.Rows.Add(tr_st);
            }
            foreach (DataRow row in submenus)
            {
                string codept = row["codept"].ToString();
                TableRow main_tr = new TableRow();
                main_tr.Height = Unit.Pixel(22);
                main_tr = new TableRow();
                TableCell main_tc = new TableCell();
                main_tc.Height = Unit.Pixel(24);
                main_tc.Wrap = false;

                Table innerTB = new Table();
                innerTB.Attributes["onmouseover"] = "imgover(this)";
                innerTB.Attributes["onmouseout"] = "imgout(this)";
                innerTB.BorderWidth = Unit.Pixel(0);
                innerTB.Width = Unit.Percentage(100);
                innerTB.CssClass = "outsubMenu2";
                TableRow inner_tr = new TableRow();
                TableCell inner_tc = new TableCell();
                inner_tc.Width = Unit.Pixel(5);
                inner_tr.Cells.Add(inner_tc);
                inner_tc = new TableCell();
                // Wraps before the lookup and increments after it. With maxImgIndex 3, indexes 0,
                // 1, 2, 0 are used in turn.
                if (imgIndex >= maxImgIndex)
                    imgIndex = 0;

                string imgSource = "images/program/" + ProgramFLs[imgIndex].Name;
                imgIndex++;

                // An isdisplay value of "0" marks the entry with green text instead of hiding it.
                if (row["isdisplay"].ToString() == "0")
                {
                    inner_tc.ForeColor = Color.Green;
                }
                inner_tc.Text = "<img src='" + imgSource + "' style='width:16px;height:16px' border=0 />";
                inner_tc.Text += "&nbsp;" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "&nbsp;";
                inner_tc.HorizontalAlign = HorizontalAlign.Left;
                inner_tc.Wrap = false;
                inner_tc.ToolTip = Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString());
                inner_tc.Wrap = false;

                inner_tr.Cells.Add(inner_tc);
                innerTB.Rows.Add(inner_tr);

                main_tc.Controls.Add(innerTB);

                main_tr.Cells.Add(main_tc);

                //比讀xml更快，不Cache在ram中  
                DataRow proRow = Belneren.Web.DataAccess.iXmlProvider.SelectSingleRecordRunTime("approcess", "", row["pid"].ToString());
                string outTitle = Belneren.Web.Utility.iMessage.GetTitle(proRow["titlekey"].ToString(), proRow["name"].ToString());

                proRow = null;
                outTitle = outTitle + ">>";

                // Looks up the label for the row's apmenucode in the pid's menu-code collection. A
                // missing key gives null, and null and empty are both left without the ">>"
                // separator.
                string apcode = Belneren.Web.Business.Business.GetMenuCodeString(row["pid"].ToString())[row["apmenucode"].ToString()];
                if (apcode != "" && apcode != null)
                    apcode = apcode + ">>";

                // Builds the breadcrumb from process title, code label and program title. For
                // example, "Sales", "Orders" and "Entry" give "Sales>>Orders>>Entry"; with no code
                // label the result is "Sales>>Entry", because a null string concatenates as empty.
                string ifrmurl = "javascript:loadpg('../common/"+ ModularService.GetPgHandle(row["codept"].ToString()) + "','" + row["pgid"] + "','" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'," + "'" + outTitle + apcode + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "')";

                main_tr.Attributes["onclick"] = ifrmurl;
                stTB.Rows.Add(main_tr);
            }
        }


        /// <summary>
        /// Page method for sign-out. The two steps are in separate try blocks, so a failure
        /// removing the online-user record still lets the forms sign-out run. Exceptions from
        /// either step are discarded and the caller receives nothing.
        /// </summary>
        [System.Web.Services.WebMethod]
        public static void LogOut()
        {
            try
            {
                Belneren.Web.Business.LoginUser.RemoveUserOnline();
            }
            catch (Exception)
            { }


            try
            {
                if (HttpContext.Current.User.Identity.IsAuthenticated)
                {
                    System.Web.Security.FormsAuthentication.SignOut();
                }
            }
            catch (Exception)
            { }


        }

        /// <summary>
        /// Records an opened program in aphistory for the current user and store, keeping about ten
        /// entries. An existing entry with the same pgid is deleted first, so reopening a program
        /// re-adds it and does not duplicate it.
        /// </summary>
        [System.Web.Services.WebMethod]
        public static void RemeberHistory(string pghandle, string pgid, string pgname, string programPath)
        {

                string SQLCmd = "";
                //紀錄前10筆
                SQLCmd = SQLCmd + "delete from aphistory where userid='" + Belneren.Web.Business.LoginUser.Userid + "' and storeid='" + Belneren.Web.Business.LoginUser.ApplicationId + "' and pgid='" + (pgid ?? "").Replace("'", "''") + "';";
                SQLCmd = SQLCmd + "select count(*) from aphistory where userid='" + Belneren.Web.Business.LoginUser.Userid + "' and storeid='" + Belneren.Web.Business.LoginUser.ApplicationId + "'";

                Belneren.Web.DataAccess.BaseDataProvider Db = Belneren.Web.DataAccess.DbSelector.GetDbClass();
                // The scalar read is converted to the remaining entry count for this user and
                // store, after the duplicate delete in the same batch.
                int count = Convert.ToInt32(Db.ExecuteScalar(SQLCmd));

                // A count of 10 or more removes the single row with the lowest porder. Example: 10
                // entries plus a new page gives 10 > 9, one delete, leaving 9, then the insert
                // makes 10 again. Only one row is removed per call.
                if (count > 9)
                {
                    SQLCmd = "delete from aphistory where porder=(select min(porder) from aphistory where userid='" + Belneren.Web.Business.LoginUser.Userid + "' and storeid='" + Belneren.Web.Business.LoginUser.ApplicationId + "')";
                    Db.ExecuteSQL(SQLCmd);
                }
                Db.Disconnect();
                Db.Dispose();
                System.Collections.Specialized.NameValueCollection parms = new System.Collections.Specialized.NameValueCollection();
                parms.Add("storeid", Belneren.Web.Business.LoginUser.ApplicationId);
                parms.Add("userid", Belneren.Web.Business.LoginUser.Userid);
                parms.Add("pgid", pgid);
                parms.Add("pgname", pgname);
                parms.Add("pghandle", pghandle);
                parms.Add("programmpath", programPath);

                // Inserts the new entry through NV_Insert, which takes column names from the
                // collection keys above.
                Belneren.Web.DataAccess.BaseDataProcess DbS = Belneren.Web.DataAccess.DbSelector.GetDbProcess();
                DbS.NV_Insert(parms, "aphistory", null);
                DbS = null;
                parms = null;

                

        }

        /// <summary>
        /// Page method that returns the submenu HTML for one header. pid "wizard_pid" lists design
        /// programs matched to the user's menus. tbName "apmenu" lists the pid's entries, ungrouped
        /// ones first and then one collapsible group per menu code. Any other combination returns
        /// an empty string, since nothing is appended to sb.
        /// </summary>
        [WebMethod]
        public static string getMenus(string pid, string tbName)
        {
            // The static icon list may be empty if no page instance has loaded it since the
            // application started. In that case it is filled here from the current request's
            // physical path.
            if (ProgramImgs.Count == 0)
            {
                setProgramImgs();
            }
            System.Text.StringBuilder sb = new System.Text.StringBuilder();

            //若是製作精靈
            //則用GetSysMenuDataRow(Belneren.Web.Business.Business.Userid)做迴圈,為底下已有的角色方案表
            //用doc  欄位判斷目前的選單底下是那個角色會用到的
            if (pid=="wizard_pid")
            {
                // For each of the user's menus, every displayed 'st' apmodel record whose doc list
                // names that menu's pid is imported into dt.
                DataRow[] rowbd = Belneren.Web.Business.Business.GetSysMenuDataRow(Belneren.Web.Business.Business.Userid);
                DataTable dt = Belneren.Web.DataAccess.iXmlProvider.GetDataTable("apmodel").Clone();
                string[] arrdoc =null;
                foreach (DataRow rowb in rowbd)
                {
                     DataRow[] rows = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apmodel", "codept='st' and doc<>'' and isdisplay='1'", "porder desc");
                     if (rows != null)
                     {
                         foreach (DataRow row in rows)
                         {
                             arrdoc = row["doc"].ToString().ToLower().Split(',');

                             // Rows.Find searches the primary key that Clone copies from the
                             // apmodel schema. With pgid as that key, a program named by several
                             // menus is imported once.
                             if (dt.Rows.Find(row["pgid"].ToString()) == null && Array.IndexOf(arrdoc, rowb["pid"].ToString().ToLower()) > -1)
                             {
                                 dt.ImportRow(row);
                             }
                         }
                     }
                }

                sb.Append("<table class='submenutable' id='SubTable_" + pid + "' border=0 cellspadding=0 cellspacing=0 align='left' width=100%>");
                sb.Append("<tr><td><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% >");

                foreach (DataRow row in dt.Rows)
                {
                    // Increments before the wrap check, so the first icon used is the one after
                    // the shared position. With maxImgIndex 4 and imgIndex 3, the index becomes 4
                    // and wraps to 0. If no png files exist, ProgramImgs is empty and index 0 is
                    // out of range.
                    imgIndex++;
                    if (imgIndex >= maxImgIndex)
                        imgIndex = 0;

                    string imgSource = "images/program/" + ProgramImgs[imgIndex];


                    string outTitle = Belneren.Web.Utility.iMessage.GetString("wizard_pid");
                    outTitle = outTitle + ">>";
                    
                        // Wizard entries always use the "st" page handle, and their breadcrumb is
                        // the wizard label followed by ">>" and the program title.
                        string ifrmurl = "javascript:loadpg('../common/" + ModularService.GetPgHandle("st") + "','" + row["pgid"] + "','" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'," + "'" + outTitle + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "')";


                        sb.Append("<tr onclick=\"" + ifrmurl + "\" style='cursor:pointer'><td><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% onmouseover='imgover(this)' onmouseout='imgout(this)' class='outsubMenu2'>");
                        sb.Append("<tr><td width='5px'></td><td " + (row["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=left alt='" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'><img src='" + imgSource + "' style='width:16px;height:16px' border=0 />&nbsp;" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "&nbsp;</td></tr>");
                        sb.Append("</table></td></tr>");
                }
                sb.Append("</table></td></tr></table>");
                dt.Dispose();

            }
            else if (tbName == "apmenu")
            {
                    // Keys are menu codes and values are their display labels, as used for the
                    // group rows below.
                    System.Collections.Specialized.NameValueCollection mcodes = Belneren.Web.Business.Business.GetMenuCodeString(pid);
                    string othersql = "";
                    // Builds the filter for entries outside every code group. Keys A and B give
                    // "apmenucode<>'A' and apmenucode<>'B'"; with no keys the filter is empty.
                    foreach (string s in mcodes.AllKeys)
                    {
                        if (othersql != "")
                            othersql = othersql + " and ";
                        othersql = othersql + "apmenucode<>'" + s + "'";
                    }

                    sb.Append("<table class='submenutable' id='SubTable_" + HttpUtility.HtmlEncode(pid) + "' border=0 cellspadding=0 cellspacing=0 align='left' width=100%>");

                    DataRow[] others = Belneren.Web.Business.Business.GetSubMenuDataRow(Belneren.Web.Business.Business.Userid, pid, othersql);
                    if (others.Length > 0)
                    { 
                        sb.Append("<tr><td><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% >");
                    }
                    foreach (DataRow row in others)
                    {
                        imgIndex++;
                        if (imgIndex >= maxImgIndex)
                            imgIndex = 0;

                        string imgSource = "images/program/" + ProgramImgs[imgIndex];

                        //比讀xml更快，不Cache在ram中  
                        DataRow proRow = Belneren.Web.DataAccess.iXmlProvider.SelectSingleRecordRunTime("approcess", "", row["pid"].ToString());
                        string outTitle = Belneren.Web.Utility.iMessage.GetTitle(proRow["titlekey"].ToString(), proRow["name"].ToString());
                        proRow = null;
                        outTitle = outTitle + ">>";

                        string apcode = Belneren.Web.Business.Business.GetMenuCodeString(row["pid"].ToString())[row["apmenucode"].ToString()];
                        if (apcode != "" && apcode != null)
                            apcode = apcode + ">>";

                        string ifrmurl = "javascript:loadpg('../common/" + ModularService.GetPgHandle(row["codept"].ToString()) + "','" + row["pgid"] + "','" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'," + "'" + outTitle + apcode + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "')";

                        sb.Append("<tr onclick=\"" + ifrmurl + "\" style='cursor:pointer'><td><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% onmouseover='imgover(this)' onmouseout='imgout(this)' class='outsubMenu2'>");
                        sb.Append("<tr><td width='5px'></td><td " + (row["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=left alt='" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'><img src='" + imgSource + "' style='width:16px;height:16px' border=0 />&nbsp;" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "&nbsp;</td></tr>");
                        sb.Append("</table></td></tr>");
                    }
                    if (others.Length > 0)
                    {
                        sb.Append("</table></td></tr>");
                    }

                    if (mcodes.Count > 0)
                    {
                        sb.Append("<tr><td><table border=0 cellspadding=0 cellspacing=0 align='left' width=100%  class='outsubMenu2'>");
                    }
                    foreach (string key in mcodes.AllKeys)
                    {
                        string filter = "apmenucode='" + key + "'";
                        DataRow[] submenus = Belneren.Web.Business.Business.GetSubMenuDataRow(Belneren.Web.Business.Business.Userid, pid, filter);
                        // Codes with no visible entries for this user produce no group row.
                        if (submenus.Length > 0)
                        {
                            // The group header row toggles through the client openSub function.
                            // Its entries follow in a row that starts hidden.
                            sb.Append("<tr onclick=\"openSub(this)\"><td style='cursor:pointer'><img src='images/dirclose.gif' border=0>&nbsp;" + mcodes[key] + "&nbsp;</td></tr>");
                            sb.Append("<tr style='display:none'><td><table border=0 cellspadding=0 cellspacing=0 align='left' width=100%  class='outsubMenu2'>");

                            foreach (DataRow row in submenus)
                            {
                                imgIndex++;
                                if (imgIndex >= maxImgIndex)
                                    imgIndex = 0;

                                string imgSource = "images/program/" + ProgramImgs[imgIndex];

                                //比讀xml更快，不Cache在ram中  
                                DataRow proRow = Belneren.Web.DataAccess.iXmlProvider.SelectSingleRecordRunTime("approcess", "", row["pid"].ToString());
                                string outTitle = Belneren.Web.Utility.iMessage.GetTitle(proRow["titlekey"].ToString(), proRow["name"].ToString());
                                proRow = null;
                                outTitle = outTitle + ">>";

                                string apcode = Belneren.Web.Business.Business.GetMenuCodeString(row["pid"].ToString())[row["apmenucode"].ToString()];
                                if (apcode != "" && apcode != null)
                                    apcode = apcode + ">>";

                                string ifrmurl = "javascript:loadpg('../common/" + ModularService.GetPgHandle(row["codept"].ToString()) + "','" + row["pgid"] + "','" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'," + "'" + outTitle + apcode + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "')";

                                sb.Append("<tr onclick=\"" + ifrmurl + "\" style='cursor:pointer'><td><table border=0 cellspadding=0 cellspacing=0 align='left' width=100% onmouseover='imgover(this)' onmouseout='imgout(this)' class='outsubMenu2'>");
                                sb.Append("<tr><td width='5px'></td><td " + (row["isdisplay"].ToString() == "0" ? "style='color:green'" : "") + " nowrap='true' align=left alt='" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "'><img src='" + imgSource + "' style='width:16px;height:16px' border=0 />&nbsp;" + Belneren.Web.Utility.iMessage.GetTitle(row["titlekey"].ToString(), row["name"].ToString()) + "&nbsp;</td></tr>");
                                sb.Append("</table></td></tr>");
                            }
                            sb.Append("</table></td></tr>");
                        }
                        submenus = null;
                    }
                    if (mcodes.Count > 0)
                    {
                        sb.Append("</table></td></tr>");
                    }
                    mcodes = null;
                    sb.Append("</table>");
            }


            string outhtml = sb.ToString();
            sb = null;
            return outhtml;
        }
        /// <summary>
        /// Lists the png files under EIS/images/Program in the order Directory.GetFiles returns
        /// them and keeps only their file names. The new list is swapped in whole before
        /// maxImgIndex is updated to its count.
        /// </summary>
        private static void setProgramImgs()
        {
            string[] fileEntries = Directory.GetFiles(HttpContext.Current.Request.PhysicalApplicationPath + "/EIS/images/Program/", "*.png");
            System.Collections.ArrayList imgs = new System.Collections.ArrayList();
            foreach (string flpath in fileEntries)
            {
                imgs.Add(Path.GetFileName(flpath));
            }
            fileEntries = null;
            ProgramImgs = imgs;
            maxImgIndex = imgs.Count;
        }
        /// <summary>
        /// Rebuilds only the pending-item list and its count on postback.
        /// </summary>
        protected void RefreshHidBtn_Click(object sender, EventArgs e)
        {
            LoadHID();
        }
        /// <summary>
        /// Recounts the current user's messages into Alerts on postback. Unlike Page_Load, this
        /// result is tested against null, not DBNull.
        /// </summary>
        protected void RefreshAlertBtn_Click(object sender, EventArgs e)
        {
            Belneren.Web.DataAccess.BaseDataProvider Db = Belneren.Web.DataAccess.DbSelector.GetDbClass();
            string sql = "select count(*) from apmessageh where recempid='" + Belneren.Web.Business.Business.Userid + "'";
            object OBJ = Db.ExecuteScalar(sql);
            if (OBJ != null)
            {
                Alerts = OBJ.ToString();
            }
            OBJ = null;
            Db.Disconnect();
            Db.Dispose();
        }
}
}
