/*
 * Shows one approval step of a workflow document and lets the reviewer record a result code and
 * note for it. On the first request Page_Load fills the two code lists. It takes the step key from
 * the bodyno query value or, if that is missing, from the lowest apappnext row of the
 * programid/hid/compid triple that has no result yet. It loads that row into the form and calls
 * BindGrid to list the steps already reviewed. The bodyno box carries the loaded key across the
 * postback, and SaveBtn_Click updates the row with that key and rebinds the grid. Query-string and
 * form values spliced into SQL go through SqlText or SqlNumber.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.OleDb;
using System.Data.SqlClient;

namespace Belneren.Web.WorkFlow
{
    public partial class CheckForm : System.Web.UI.Page
    {
        /// <summary>
        /// Header texts and the button caption are set on every request, postbacks included. The
        /// loading inside the IsPostBack check runs only on the first request, so a postback keeps
        /// the reviewer's edited values for SaveBtn_Click.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            #region 加载gridview表头
            //stepno,uname,ddate,codek,memo
            IGridView1.Columns[0].HeaderText = Belneren.Web.Utility.iMessage.GetString("WKF_stepno");
            // Indexes 0 to 4 follow the column order BindGrid selects: stepno, uname, ddate,
            // codek, memo.
            IGridView1.Columns[1].HeaderText = Belneren.Web.Utility.iMessage.GetString("WKF_uname");
            IGridView1.Columns[2].HeaderText = Belneren.Web.Utility.iMessage.GetString("WKF_ddate");
            IGridView1.Columns[3].HeaderText = Belneren.Web.Utility.iMessage.GetString("WKF_codek");
            IGridView1.Columns[4].HeaderText = Belneren.Web.Utility.iMessage.GetString("WKF_memo");

            #endregion

            SaveBtn.Text = Belneren.Web.Utility.iMessage.GetString("btn_Save");

            if (!IsPostBack)
            {
                string sql = "select code,othername from apcodeb where otherid='k'";
                codek.DataBind(sql, false);
                sql = "select code,othername from apcodeb where otherid='kc'";
                codekc.DataBind(sql, false);

                DataAccess.BaseDataProvider objBDP = DataAccess.DbSelector.GetDbClass();
                string bodynoKey = Request.QueryString["bodyno"];
                if (bodynoKey == null)//待审清单只带programid,hid,compid: 取该单据还没审核的第一步
                {
                    // min ignores NULL, so when every step already has a result, or the triple
                    // matches nothing, the scalar is NULL and Convert.ToString gives an empty
                    // string. SqlNumber turns that into NULL, the lookup below matches no row, and
                    // saving is disabled.
                    bodynoKey = System.Convert.ToString(objBDP.ExecuteScalar("select min(bodyno) from apappnext where prg_name='" + SqlText(Request.QueryString["programid"]) + "' and hid='" + SqlText(Request.QueryString["hid"]) + "' and compid='" + SqlText(Request.QueryString["compid"]) + "' and coalesce(codek,'0')='0'"));
                }

                // Each branch selects the same five columns and differs only in its null-replacing
                // function, so the reader indexes below hold for every database. The default
                // branch also limits the result with top 1.
                switch (Belneren.Web.DataAccess.DbSelector.DataBaseType)
                {
                    case DataAccess.DbSelector.DBType.SQLServer:
                        sql = @"select isnull(codek,''),isnull(codekc,''),isnull(memo,''),isnull(userid,''),bodyno from apappnext
                                    where bodyno=" + SqlNumber(bodynoKey);
                        break;
                    case DataAccess.DbSelector.DBType.PgSql:
                        sql = @"select coalesce(codek,''),coalesce(codekc,''),coalesce(memo,''),coalesce(userid,''),bodyno from apappnext
                               where bodyno=" + SqlNumber(bodynoKey);
                        break;
                    case DataAccess.DbSelector.DBType.MySql:
                        sql = @"select ifnull(codek,''),ifnull(codekc,''),ifnull(memo,''),ifnull(userid,''),bodyno from apappnext
                                where bodyno=" + SqlNumber(bodynoKey);
                        break;
                    case DataAccess.DbSelector.DBType.Oracle:
                        sql = @"select NVL(codek,''),NVL(codekc,''),NVL(memo,''),NVL(userid,''),bodyno from apappnext
                                where bodyno=" + SqlNumber(bodynoKey);
                        break;
                    default:
                        sql = @"select top 1 isnull(codek,''),isnull(codekc,''),isnull(memo,''),isnull(userid,''),bodyno from apappnext
                                where bodyno=" + SqlNumber(bodynoKey);
                        break;
                }
            

                System.Data.IDataReader odr = objBDP.GetDataReader(sql);

                if (odr.Read())
                {
                    codek.iValue = odr[0].ToString();
                    codekc.iValue = odr[1].ToString();
                    memo.iValue = odr[2].ToString();
                    // SaveBtn_Click uses this box as its update key, so it must hold the bodyno of
                    // the row just read.
                    bodyno.iValue = odr[4].ToString();
                    SaveBtn.Enabled = true;
                }
                else
                {
                    // No matching step leaves the form empty and blocks saving. This happens, for
                    // example, for a finished document or a bodyno that SqlNumber turned into
                    // NULL.
                    SaveBtn.Enabled = false;
                }
                odr.Close();

                objBDP.Disconnect();
                objBDP.Dispose();
                BindGrid();
            }
            
        }
        /// <summary>
        /// 绑定gridview
        /// </summary>
        private void BindGrid()
        {
            //system settings
            string UserTableName=Belneren.Web.Utility.SystemSettings.UserTableName;
            string UserIDField=Belneren.Web.Utility.SystemSettings.UserIDField;
            string UserNameField=Belneren.Web.Utility.SystemSettings.UserNameField;
            string UserPwdField=Belneren.Web.Utility.SystemSettings.UserPwdField;

            IGridView1.Attributes["bordercolor"] = "#666666";

            string sql;

            // Lists the steps of the programid/hid/compid document whose codek is neither NULL nor
            // '0', in bodyno order. That is the opposite filter to the step picked in Page_Load.
            // The SQL Server, PostgreSQL and default branches take the user table and its id and
            // name columns from SystemSettings. The MySQL and Oracle branches join apuser on
            // userid and read uname.
            switch (Belneren.Web.DataAccess.DbSelector.DataBaseType)
            {
                case DataAccess.DbSelector.DBType.SQLServer:
                    // With left joins a reviewed step still appears when its userid or codek has
                    // no match, with an empty name or label. othername is aliased codek so the
                    // grid shows the label rather than the raw code.
                    sql = "select n.stepno,u." + UserNameField + " as uname,n.ddate,b.othername as codek,n.memo from apappnext n ";
                    sql = sql + " left join " + UserTableName + " u on u." + UserIDField + "=n.userid ";
                    sql = sql + " left join apcodeb b on b.otherid='k' and b.code=n.codek \r\n                           where n.prg_name='" + SqlText(Request.QueryString["programid"]) + "' and n.hid='" + SqlText(Request.QueryString["hid"]) + "' and n.compid='" + SqlText(Request.QueryString["compid"]) + "' and isnull(n.codek,'0')<>'0' order by n.bodyno";
                    break;
                case DataAccess.DbSelector.DBType.PgSql:
                    sql = "select n.stepno,u." + UserNameField + " as uname,n.ddate,b.othername as codek,n.memo from apappnext n ";
                    sql = sql + " left join " + UserTableName + " u on u." + UserIDField + "=n.userid ";
                    sql = sql + " left join apcodeb b on b.otherid='k' and b.code=n.codek \r\n                            where n.prg_name='" + SqlText(Request.QueryString["programid"]) + "' and n.hid='" + SqlText(Request.QueryString["hid"]) + "' and n.compid='" + SqlText(Request.QueryString["compid"]) + "' and coalesce(n.codek,'0')<>'0' order by n.bodyno";
                    break;
                case DataAccess.DbSelector.DBType.MySql:
                    sql = @"select n.stepno,u.uname,n.ddate,b.othername as codek,n.memo
                           from apappnext n 
                           left join apuser u on u.userid=n.userid
                           left join apcodeb b on b.otherid='k' and b.code=n.codek 
                           where n.prg_name='" + SqlText(Request.QueryString["programid"]) + "' and n.hid='" + SqlText(Request.QueryString["hid"]) + "' and n.compid='" + SqlText(Request.QueryString["compid"]) + "' and ifnull(n.codek,'0')<>'0' order by n.bodyno";
                    break;
                case DataAccess.DbSelector.DBType.Oracle:
                    sql = @"select n.stepno,u.uname,n.ddate,b.othername as codek,n.memo
                           from apappnext n 
                           left join apuser u on u.userid=n.userid
                           left join apcodeb b on b.otherid='k' and b.code=n.codek 
                           where n.prg_name='" + SqlText(Request.QueryString["programid"]) + "' and n.hid='" + SqlText(Request.QueryString["hid"]) + "' and n.compid='" + SqlText(Request.QueryString["compid"]) + "' and NVL(n.codek,'0')<>'0' order by n.bodyno";
                    break;
                default:
                    sql = "select n.stepno,u." + UserNameField + " as uname,n.ddate,b.othername as codek,n.memo from apappnext n ";
                    sql = sql + " left join " + UserTableName + " u on u." + UserIDField + "=n.userid ";
                    sql = sql + " left join apcodeb b on b.otherid='k' and b.code=n.codek \r\n                           where n.prg_name='" + SqlText(Request.QueryString["programid"]) + "' and n.hid='" + SqlText(Request.QueryString["hid"]) + "' and n.compid='" + SqlText(Request.QueryString["compid"]) + "' and isnull(n.codek,'0')<>'0' order by n.bodyno";
                    break;
            }

            DataAccess.BaseDataProvider objBDP = DataAccess.DbSelector.GetDbClass();

            DataView dtv = objBDP.GetDataView(sql);

            IGridView1.DataSource = dtv;
            IGridView1.DataBind();


            objBDP.Disconnect();
            objBDP.Dispose();
                 
            
        }

        /// <summary>
        /// Writes the reviewer's choice into the apappnext row keyed by the bodyno box. It then
        /// shows a message and rebinds the grid so the new result appears in the history.
        /// </summary>
        protected void SaveBtn_Click(object sender, EventArgs e)
        {
            DataAccess.BaseDataProvider objBDP = DataAccess.DbSelector.GetDbClass();

            string sql = "";
            // Counts catalog entries for a table named apbrancb, using a query per dialect; the
            // default branch uses sysobjects. The count only decides which update text is built.
            switch (Belneren.Web.DataAccess.DbSelector.DataBaseType)
            {
                case DataAccess.DbSelector.DBType.PgSql:
                    sql = "select count(*) from pg_tables where tablename='apbrancb'";
                    break;
                case DataAccess.DbSelector.DBType.MySql:
                    sql = "select count(*) from information_schema.tables where table_schema=database() and table_name='apbrancb'";
                    break;
                case DataAccess.DbSelector.DBType.Oracle:
                    sql = "select count(*) from user_tables where upper(table_name)='APBRANCB'";
                    break;
                default:
                    sql = "select COUNT(*) from sysobjects where id = object_id('apbrancb')";
                    break;
            }

            int count = System.Convert.ToInt32(objBDP.ExecuteScalar(sql));

            if (count > 0)//表示开启了分公司
            {
                // When apbrancb exists, the update also stores Business.Userid as the reviewer.
                // The date from iDateFunctions.Today for the CN region is placed between quotes as
                // returned.
                sql = "update apappnext set codek='" + SqlText(codek.iValue) + "',memo='" + SqlText(memo.iValue) + "',userid='"
                        + SqlText(Belneren.Web.Business.Business.Userid) + "',ddate='" + (Belneren.Web.Utility.iDateFunctions.Today(Belneren.Web.Utility.iDateFunctions.RegionTime.CN_Region)) + "'  where  bodyno=" + SqlNumber(bodyno.iValue);
            }
            else
            {
                // Without apbrancb the userid column keeps its value, and only codek, memo and
                // ddate change.
                sql = "update apappnext set codek='" + SqlText(codek.iValue) + "',memo='" + SqlText(memo.iValue) + "',ddate='" + (Belneren.Web.Utility.iDateFunctions.Today(Belneren.Web.Utility.iDateFunctions.RegionTime.CN_Region)) + "'  where  bodyno=" + SqlNumber(bodyno.iValue);
            }

            // Only the update is inside the try, so an exception from the catalog count above is
            // not caught here. A failing update shows the database message instead of the success
            // text, and the provider is still closed and the grid rebound afterwards.
            try
            {
                objBDP.ExecuteSQL(sql);
                Belneren.Web.Utility.iMessage.MsgBox(this, Belneren.Web.Utility.iMessage.GetString("WKF_OK"));
            }
            catch (Exception ex)
            {
                Belneren.Web.Utility.iMessage.MsgBox(this, ex.Message);
            }
            objBDP.Disconnect();
            objBDP.Dispose();
            BindGrid();
        }

        /// <summary>
        /// Prepares a value for a single-quoted SQL literal: null becomes an empty string and each
        /// single quote is doubled, so O'Brien becomes O''Brien. On MySQL each backslash is doubled
        /// as well.
        /// </summary>
        private static string SqlText(string value)
        {
            if (value == null)
            {
                return "";
            }
            string text = value;
            if (Belneren.Web.DataAccess.DbSelector.DataBaseType == DataAccess.DbSelector.DBType.MySql)
            {
                text = text.Replace("\\", "\\\\");
            }
            return text.Replace("'", "''");
        }

        /// <summary>
        /// Renders a value as an invariant-culture number. NumberStyles.Number allows whitespace, a
        /// sign, a decimal point and thousands separators, so " 1,024 " becomes 1024. Null, empty
        /// or non-numeric text gives NULL.
        /// </summary>
        private static string SqlNumber(string value)
        {
            decimal number;
            if (decimal.TryParse(value, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, out number))
            {
                return number.ToString(System.Globalization.CultureInfo.InvariantCulture);
            }
            // bodyno=NULL is never true in SQL, so an unreadable key selects or updates no row
            // rather than raising an error.
            return "NULL";
        }
    }
}
