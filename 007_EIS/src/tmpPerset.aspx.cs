/*
 * Configures what one desktop slot shows, either for a role (tablename desktoproleh, keyed by
 * roleid) or for the current user (desktoph and desktopb, keyed by userid). tmpType names the
 * header column that holds the slot's code, and its last character selects the matching Url and
 * Gra columns; for example, a tmpType ending in 2 uses Url2 and Gra2. Page_Load reads the stored
 * code, URL and program id, fills in a default code, loads two menu dropdowns and restores the
 * saved detail. Choosing a menu in Pid lists its programs in the grid with the saved ones marked,
 * while choosing one in Pid2 fills the Pgid dropdown. SaveBtn_Click builds one batch of
 * semicolon-separated statements and runs it in a single call.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Belneren;
using Belneren.Web;
using Belneren.Web.DataAccess;
using Belneren.Web.Utility;
using Belneren.Web.UI;
using Microsoft.VisualBasic;
using System.Web.UI;
using System.Web.UI.WebControls;
using Belneren.Web.UI.WebControls;
using Belneren.Web.Business;
using System.Text;
namespace EIS
{
	public class tmpPerset : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected Belneren.Web.UI.WebControls.iDropDownList Code;
		protected Belneren.Web.UI.WebControls.iDropDownList Pid;
		protected Belneren.Web.UI.WebControls.iGridView GridView1;
		protected Belneren.Web.UI.WebControls.iTextBox URL;
		protected Belneren.Web.UI.WebControls.iDropDownList Pid2;
		protected Belneren.Web.UI.WebControls.iDropDownList Pgid;
		protected System.Web.UI.WebControls.Button SaveBtn;
        /// <summary>
        /// Roleid, tmpType and TableName are reassigned from the request on every load, including
        /// postbacks, so the event handlers see current values.
        /// </summary>
        public string Roleid = "";
        public string tmpType = "";
        public string TableName = "";

		private static string SqlText(string value)
		{
			return value == null ? null : value.Replace("'", "''");
		}

		/// <summary>
		/// Keeps only letters, digits and underscores, because tmpType and tablename are pasted
		/// into SQL as column and table names, where quote escaping would not apply; for example,
		/// "tmp1;x" becomes "tmp1x".
		/// </summary>
		private static string SqlName(string value)
		{
			if (value == null) { return null; }
			StringBuilder sb = new StringBuilder();
			foreach (char ch in value)
			{
				if (char.IsLetterOrDigit(ch) || ch == '_') { sb.Append(ch); }
			}
			return sb.ToString();
		}

		protected void Page_Load(object sender, System.EventArgs e)
		{			
            Roleid = Request["roleid"];
            tmpType = SqlName(Request["tmpType"]);
            TableName = SqlName(Request["tablename"]);

            if (!IsPostBack)
            {
                BaseDataProvider dbd = DbSelector.GetDbClass();                
                string Code1 = "";               
                // The last character of tmpType picks the Url and Gra column suffix and the
                // default code below.
                string l_tmpType = tmpType.Substring(tmpType.Length - 1, 1);
                string l_url = "";
                string l_pgid = "";
                string sql = "";
                // Only the exact value desktoproleh selects the role tables; any other tablename
                // is queried by userid.
                if (TableName == "desktoproleh")
                {
                    sql = "select " + tmpType + ",Url" + l_tmpType + ",Gra" + l_tmpType + " from " + TableName + " where roleid='" + SqlText(Roleid) + "'";
                }
                else
                {
                    sql = "select " + tmpType + ",Url" + l_tmpType + ",Gra" + l_tmpType + " from " + TableName + " where userid='" + Business.Userid + "'";
                }
                System.Data.IDataReader dbw = dbd.GetDataReader(sql);
                if (dbw.Read())
                {
                    Code1 = dbw[0] is DBNull ? "" : dbw[0].ToString();
                    l_url = dbw[1] is DBNull ? "" : dbw[1].ToString();
                    l_pgid = dbw[2] is DBNull ? "" : dbw[2].ToString();
                }
                dbw.Close();

                // With no stored code, suffixes 1 to 3 default to F1 to F3 and suffix 4 to HIS;
                // any other suffix leaves the code empty.
                if (Code1 == "")
                {
                    if (l_tmpType == "1") { Code1 = "F1"; }
                    if (l_tmpType == "2") { Code1 = "F2"; }
                    if (l_tmpType == "3") { Code1 = "F3"; }
                    if (l_tmpType == "4") { Code1 = "HIS"; }
                }
                Code.iValue = Code1;

                // Both menu dropdowns receive the same items; a row that throws while being read
                // is skipped by the empty catch, and the loop moves on.
                DataRow[] dr = Business.GetSysMenuDataRow(Business.Userid);
                if (dr != null)
                {
                    foreach (DataRow sr in dr)
                    {
                        try
                        {
                            ListItem li = new ListItem();
                            li.Text = iMessage.GetTitle(sr["titlekey"], sr["name"].ToString());
                            li.Value = sr["pid"].ToString();
                            Pid.Items.Add(li);
                            ListItem li2 = new ListItem();
                            li2.Text = iMessage.GetTitle(sr["titlekey"], sr["name"].ToString());
                            li2.Value = sr["pid"].ToString();
                            Pid2.Items.Add(li2);
                        }
                        catch (Exception)
                        {}
                    }
                }
                // Only the URL and GRA codes restore a stored detail. For GRA, the parent menu of
                // the saved program is selected first, then the Pid2 handler binds Pgid's items,
                // and only after that can the saved program be selected in Pgid.
                if (Code1 == "URL")
                {
                    URL.iValue = l_url;
                }
                else if (Code1 == "GRA")
                {
                    try
                    {
                        Pid2.iValue = ModularService.GetPid(l_pgid);
                        this.Pid2_SelectedIndexChanged(null, null);
                        Pgid.iValue = l_pgid;
                    }
                    catch (Exception)
                    {}
                }
            }
		}

		protected void Pid_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			this.BindGrid();
		}

		/// <summary>
		/// Reads the pgids already saved for this owner, slot code and tmpType. It then builds one
		/// row for each program under the menu selected in Pid, setting ischeck to "checked" when
		/// that pgid was saved, and binds the rows to GridView1.
		/// </summary>
		private void BindGrid()
		{
            BaseDataProvider dbd = DbSelector.GetDbClass();
            string sql = "";
            if (TableName == "desktoproleh")
            {
                sql = "select pgid from DeskTopRoleB where roleid='" + SqlText(Roleid) + "' and code='" + SqlText(Code.iValue) + "' and tmptype='" + tmpType + "'";
            }
            else
            {
                sql = "select pgid from DeskTopB where userid='" + Business.Userid + "' and code='" + SqlText(Code.iValue) + "' and tmptype='" + tmpType + "'";
            }
            DataTable ds = dbd.GetDataTable(sql);

            DataTable dt = new DataTable();
            dt.Columns.Add(new DataColumn("pgid", typeof(string)));
            dt.Columns.Add(new DataColumn("name", typeof(string)));
            dt.Columns.Add(new DataColumn("ischeck", typeof(string)));
            DataRow[] d = Business.GetSubMenuDataRow(Business.Userid,Pid.iValue);
            foreach (DataRow dr in d)
            {
                DataRow dr2 = dt.NewRow();
                dr2["pgid"] = dr["pgid"];
                dr2["name"] = iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString());
                // DataTable.Select filters the saved rows in memory, so a match count above zero
                // means the program is already on the slot.
                Boolean isCheck = ds.Select("pgid='" + dr2["pgid"].ToString() + "'").Length > 0;
                dr2["ischeck"] = (isCheck ? "checked" : "");
                dt.Rows.Add(dr2);
            }
            this.GridView1.DataSource = dt;
            this.GridView1.DataBind();

            dt.Dispose();
            ds.Dispose();
            dbd.Disconnect();
            dbd.Dispose();
		}

		/// <summary>
		/// First makes sure a header row exists: a count of zero inserts one holding the code,
		/// otherwise the code column is updated. Then statements for the chosen code are appended
		/// to the same string, and the whole batch runs in one ExecuteScalar call.
		/// </summary>
		protected void SaveBtn_Click(object sender, System.EventArgs e)
		{
            string sql;
			if (TableName == "desktoproleh")
			{
				sql = "select count(*) from desktoproleh where roleid='" + SqlText(Roleid) + "'";
				BaseDataProvider dbs = DbSelector.GetDbClass();
				object Count = dbs.ExecuteScalar(sql);
                if (Convert.ToInt32(Count) == 0)
                {
                    sql = "insert into desktoproleh(roleid," + tmpType + ")values('" + SqlText(Roleid) + "','" + SqlText(Code.iValue) + "');";
                }
                else
                {
                    sql = "update desktoproleh set " + tmpType + "='" + SqlText(Code.iValue) + "' where roleid='" + SqlText(Roleid) + "';";
                }
				switch (Code.iValue)
				{
					// F3 deletes the stored entries for every program under the selected menu,
					// then deletes and re-inserts each id posted in delRecord, so the saved set
					// ends up equal to the posted list. For example, with menu programs A, B and C
					// and delRecord "A,C", all three are deleted and then A and C are inserted.
					case "F3":
						DataRow[] dr = Business.GetSubMenuDataRow(Business.Userid, Pid.iValue);
						string pgid = "";
						foreach (DataRow d in dr)
						{
							if (pgid != "") { pgid += ","; }
							pgid += "'" + d["pgid"].ToString() + "'";
						}
						if (pgid != "")
						{
                            sql += "delete from desktoproleb where roleid='" + SqlText(Roleid) + "' and pgid in (" + pgid + ") and Code='" + SqlText(Code.iValue) + "' and tmptype='" + tmpType + "';";
						}
						string[] delRecord1 = null;
						try
						{
							// When delRecord is not posted, the Split call throws and the catch
							// leaves delRecord1 null, so only the bulk delete runs.
							delRecord1 = Request["delRecord"].Split(',');
						}
						catch (Exception)
						{}
						if (delRecord1 != null)
						{
							foreach (string ss in delRecord1)
							{
                                sql += "delete from desktoproleb where roleid='" + SqlText(Roleid) + "' and pgid='" + SqlText(ss) + "' and Code='" + SqlText(Code.iValue) + "' and tmptype='" + tmpType + "';";
								sql += "insert into desktoproleb(roleid,code,pgid,tmptype)";
                                sql += "values('" + SqlText(Roleid) + "','" + SqlText(Code.iValue) + "','" + SqlText(ss) + "','" + tmpType + "');";
							}
						}
						break;
					// An empty URL ends the handler before anything executes, so even the header
					// insert or update is not run.
					case "URL":
						if (URL.iValue == "")
						{
							iMessage.MsgBox(this, "链接地址不能为空！");
							return;
						}
						// The suffix picks the URL column, e.g. a tmpType ending in 1 updates
						// url1.
						string tmpType1 = tmpType.Substring(tmpType.Length - 1);
                        sql += "update desktoproleh set url" + tmpType1 + "='" + SqlText(URL.iValue) + "' where roleid='" + SqlText(Roleid) + "'";
						break;
					case "GRA":
						if (Pgid.iValue == "")
						{
							iMessage.MsgBox(this, "没有选择程式！");
							return;
						}
						string tmpType2 = tmpType.Substring(tmpType.Length - 1);
                        sql += "update desktoproleh set gra" + tmpType2 + "='" + SqlText(Pgid.iValue) + "' where roleid='" + SqlText(Roleid) + "'";
						break;
				}
				// The finally block releases the connection whether or not the batch fails; the
				// success message appears only when no exception was raised.
				try
				{
					dbs.ExecuteScalar(sql);
				}
				catch (Exception ex)
				{
					iMessage.MsgBox(this, ex.Message);
					return;
				}
				finally
				{
					dbs.Disconnect();
					dbs.Dispose();
				}
				iMessage.MsgBox(this, iMessage.GetString("Save_Success"));
			}
			else
			{
				// The user branch mirrors the role branch, keyed by userid on desktoph and
				// desktopb, but its URL and GRA cases store the value without checking for an
				// empty one.
				sql = "select count(*) from desktoph where userid='" + Business.Userid + "'";
				BaseDataProvider dbs = DbSelector.GetDbClass();
				object Count = dbs.ExecuteScalar(sql);
                if (Convert.ToInt32(Count) == 0)
                {
                    sql = "insert into desktoph(userid," + tmpType + ")values('" + Business.Userid + "','" + SqlText(Code.iValue) + "');";
                }
                else
                {
                    sql = "update desktoph set " + tmpType + "='" + SqlText(Code.iValue) + "' where userid='" + Business.Userid + "';";
                }
				// Codes without a case here, such as F1, F2 or HIS, save only the header
				// statement.
				switch (Code.iValue)
				{
					case "F3":
						DataRow[] dr = Business.GetSubMenuDataRow(Business.Userid, Pid.iValue);
						string pgid = "";
						foreach (DataRow d in dr)
						{
							if (pgid != "") { pgid += ","; }
							pgid += "'" + d["pgid"].ToString() + "'";
						}
						if (pgid != "")
						{
                            sql += "delete from desktopb where userid='" + Business.Userid + "' and pgid in (" + pgid + ") and Code='" + SqlText(Code.iValue) + "' and tmptype='" + tmpType + "';";
						}
						string[] delRecord1 = null;
						try
						{
							delRecord1 = Request["delRecord"].Split(',');
						}
						catch (Exception)
						{}
						if (delRecord1 != null)
						{
							foreach (string ss in delRecord1)
							{
                                sql += "delete from desktopb where userid='" + Business.Userid + "' and pgid='" + SqlText(ss) + "' and Code='" + SqlText(Code.iValue) + "' and tmptype='" + tmpType + "';";
								sql += "insert into desktopb(userid,code,pgid,tmptype)";
								sql += "values('" + Business.Userid + "','" + SqlText(Code.iValue) + "','" + SqlText(ss) + "','" + tmpType + "');";
							}
						}
						break;
					case "URL":						
						string tmpType1 = tmpType.Substring(tmpType.Length - 1);
                        sql += "update desktoph set url" + tmpType1 + "='" + SqlText(URL.iValue) + "' where userid='" + Business.Userid + "'";
						break;
					case "GRA":						
						string tmpType2 = tmpType.Substring(tmpType.Length - 1);
                        sql += "update desktoph set gra" + tmpType2 + "='" + SqlText(Pgid.iValue) + "' where userid='" + Business.Userid + "'";
						break;
				}
				try
				{
					dbs.ExecuteScalar(sql);
				}
				catch (Exception ex)
				{
					iMessage.MsgBox(this, ex.Message);
					return;
				}
				finally
				{
					dbs.Disconnect();
					dbs.Dispose();
				}
				iMessage.MsgBox(this, iMessage.GetString("Save_Success"));
			}
		}
    
    /// <summary>
    /// Fills Pgid with the pgid and display name of each program under the menu selected in Pid2,
    /// leaving ischeck unset. Page_Load also calls it directly with null arguments to restore a
    /// saved GRA selection.
    /// </summary>
    protected void Pid2_SelectedIndexChanged(object sender, EventArgs e)
    {
        BaseDataProvider dbd = DbSelector.GetDbClass();
        DataTable dt = new DataTable();
        dt.Columns.Add(new DataColumn("pgid", typeof(string)));
        dt.Columns.Add(new DataColumn("name", typeof(string)));
        dt.Columns.Add(new DataColumn("ischeck", typeof(string)));
        DataRow[] d = Business.GetSubMenuDataRow(Business.Userid, Pid2.iValue);
        foreach (DataRow dr in d)
        {
            DataRow dr2 = dt.NewRow();
            dr2["pgid"] = dr["pgid"];
            dr2["name"] = iMessage.GetTitle(dr["titlekey"].ToString(), dr["name"].ToString());            
            dt.Rows.Add(dr2);
        }
        this.Pgid.DataSource = dt;
        this.Pgid.DataBind();

        dt.Dispose();
        dbd.Disconnect();
        dbd.Dispose();
    }        
    }
}
