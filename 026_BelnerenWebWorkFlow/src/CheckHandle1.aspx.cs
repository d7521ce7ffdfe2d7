/*
 * Builds the address of the page that displays one document under review and stores it in srcHead.
 * Page_Load reads the apapproveh row for the programid, Hid and compid request values. It treats
 * each of the columns key1 to key10 as a name=value fragment and joins the non-empty ones into a
 * URL-encoded query string. The target page is then chosen from the codeap and codept values that
 * iXmlProvider returns for programid. Codeap 01 opens a shared form under ../common with a gid
 * parameter; any other codeap opens the program's own page in its pid folder.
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
using System.Data.SqlClient;

namespace Belneren.Web.WorkFlow
{
    public partial class CheckHandle1 : System.Web.UI.Page
    {
        /// <summary>
        /// Stays empty when apapproveh has no matching row or the program lookup returns null. When
        /// several rows come back, the last one processed sets it.
        /// </summary>
        public string srcHead = "";
        protected void Page_Load(object sender, EventArgs e)
        {
            string programid = Request["programid"];

            string Hid = Request["Hid"];
            string compid = Request["compid"];

            // Every branch returns the ten keys, with NULL replaced by an empty string, ahead of
            // programid, hid and compid, so dr[0] to dr[9] are the keys. SQL Server, Oracle and
            // the default branch limit the result to one row; the PostgreSQL and MySQL queries do
            // not.
            string sql = "";
            switch (Belneren.Web.DataAccess.DbSelector.DataBaseType)
            {
                case DataAccess.DbSelector.DBType.SQLServer:
                    sql = @"select top 1 isnull(h.key1,'') as key1,
		                            isnull(h.key2,'') as key2,
		                            isnull(h.key3,'') as key3,
		                            isnull(h.key4,'') as key4,
		                            isnull(h.key5,'') as key5,
		                            isnull(h.key6,'') as key6,
		                            isnull(h.key7,'') as key7,
		                            isnull(h.key8,'') as key8,
		                            isnull(h.key9,'') as key9,
		                            isnull(h.key10,'') as key10,
		                            h.prg_name as programid,
                                    h.hid,h.compid
                             from apapproveh h 
                             where h.prg_name='" + SqlText(programid) + "' and h.hid='" + SqlText(Hid) + "' and h.compid='" + SqlText(compid) + "'";
                    break;
                case DataAccess.DbSelector.DBType.PgSql:
                    sql = @"select coalesce(h.key1,'') as key1,
		                            coalesce(h.key2,'') as key2,
		                            coalesce(h.key3,'') as key3,
		                            coalesce(h.key4,'') as key4,
		                            coalesce(h.key5,'') as key5,
		                            coalesce(h.key6,'') as key6,
		                            coalesce(h.key7,'') as key7,
		                            coalesce(h.key8,'') as key8,
		                            coalesce(h.key9,'') as key9,
		                            coalesce(h.key10,'') as key10,
		                            h.prg_name as programid,
                                    h.hid,h.compid
                             from apapproveh h 
                             where h.prg_name='" + SqlText(programid) + "' and h.hid='" + SqlText(Hid) + "' and h.compid='" + SqlText(compid) + "'";
                    break;
                case DataAccess.DbSelector.DBType.MySql:
                    sql = @"select ifnull(h.key1,'') as key1,
		                            ifnull(h.key2,'') as key2,
		                            ifnull(h.key3,'') as key3,
		                            ifnull(h.key4,'') as key4,
		                            ifnull(h.key5,'') as key5,
		                            ifnull(h.key6,'') as key6,
		                            ifnull(h.key7,'') as key7,
		                            ifnull(h.key8,'') as key8,
		                            ifnull(h.key9,'') as key9,
		                            ifnull(h.key10,'') as key10,
		                            h.prg_name as programid,
                                    h.hid,h.compid
                             from apapproveh h 
                             where h.prg_name='" + SqlText(programid) + "' and h.hid='" + SqlText(Hid) + "' and h.compid='" + SqlText(compid) + "'";
                    break;
                case DataAccess.DbSelector.DBType.Oracle:
                    sql = @"select NVL(h.key1,'') as key1,
		                            NVL(h.key2,'') as key2,
		                            NVL(h.key3,'') as key3,
		                            NVL(h.key4,'') as key4,
		                            NVL(h.key5,'') as key5,
		                            NVL(h.key6,'') as key6,
		                            NVL(h.key7,'') as key7,
		                            NVL(h.key8,'') as key8,
		                            NVL(h.key9,'') as key9,
		                            NVL(h.key10,'') as key10,
		                            h.prg_name as programid,
                                    h.hid,h.compid
                             from apapproveh h 
                             where h.prg_name='" + SqlText(programid) + "' and h.hid='" + SqlText(Hid) + "' and h.compid='" + SqlText(compid) + "'  and rownum=1";
                    break;
                default:
                    sql = @"select top 1 isnull(h.key1,'') as key1,
		                            isnull(h.key2,'') as key2,
		                            isnull(h.key3,'') as key3,
		                            isnull(h.key4,'') as key4,
		                            isnull(h.key5,'') as key5,
		                            isnull(h.key6,'') as key6,
		                            isnull(h.key7,'') as key7,
		                            isnull(h.key8,'') as key8,
		                            isnull(h.key9,'') as key9,
		                            isnull(h.key10,'') as key10,
		                            h.prg_name as programid,
                                    h.hid,h.compid
                             from apapproveh h 
                             where h.prg_name='" + SqlText(programid) + "' and h.hid='" + SqlText(Hid) + "' and h.compid='" + SqlText(compid) + "'";
                    break;
            }

            DataAccess.BaseDataProvider objBDP = null;
            objBDP = DataAccess.DbSelector.GetDbClass();

            System.Data.DataTable dtb = objBDP.GetDataTable(sql);

            foreach (DataRow dr in dtb.Rows)
            {

                DataRow drw = null;
                //针对以字符串值为主键的跳转，如凭证类型
                drw = Belneren.Web.DataAccess.iXmlProvider.SelectDataRowProgramm(programid);
                //查询出模块id
                if (drw != null)
                {
                    string pid = drw["pid"].ToString();
                    string codePt = drw["codept"].ToString();
                    string codeAP = drw["codeap"].ToString();
                    string PK = "";

                    for (int i = 0; i < 10; i++)
                    {
                        // i from 0 to 9 reads key1 to key10 in order, so the URL parameters follow
                        // the key column order.
                        string PV = dr[i].ToString();
                        // A separator is added only when text is already collected and the current
                        // key is not blank, so empty keys leave no stray ampersands.
                        if (PK.Trim() != "" && PV.Trim() != "")
                        {
                            PK = PK + "&";
                        }
                        //加的主键是带的单引号的,审核界面主键没有单引号
                        if (codeAP == "02" && PV.Trim() != "")
                        {
                            // For codeap 02 all single quotes are removed, for example billno='A
                            // 1' becomes billno=A 1.
                            PV = PV.Replace("'", "");
                        }
                        if (PV != "")
                        {
                            // Everything up to and including the first equals sign stays as the
                            // parameter name, and only the rest is URL-encoded, so billno=A 1
                            // becomes billno=A+1. A key with no equals sign gives IndexOf -1 and
                            // an empty name, so the whole key is encoded.
                            string vk = PV.Substring(0, PV.IndexOf("=") + 1);
                            string vv = PV.Substring(PV.IndexOf("=") + 1);
                            PV = vk + Server.UrlEncode(vv);
                        }
                        PK = PK + PV;
                    }

                    // The bare key string remains the result when codeap is 01 and codept is 12 or
                    // not listed.
                    srcHead = PK;
                    if (codeAP == "01")
                    {
                        //为了设计赋值的函数，需要转跳到审核界面。
                        switch (codePt)
                        {
                            case "14":
                            case "01":
                                // gid is the program id with f appended, so programid so01 gives
                                // gid=so01f&billno=A+1. Codept 14, 01, 11 and 09 open NHeadForm,
                                // 17 opens NEditForm, and 20 opens NTabPageFormMul.
                                PK = "gid=" + programid + "f&" + PK;
                                srcHead = "../common/NHeadForm.aspx?" + PK;
                                break;
                            case "11":
                            case "09":
                                PK = "gid=" + programid + "f&" + PK;
                                srcHead = "../common/NHeadForm.aspx?" + PK;
                                break;
                            case "17":
                                //赋值是转跳到checkform,审核时为了显示界面，需要转跳其他界面
                                PK = "gid=" + programid + "f&" + PK;
                                srcHead = "../common/NEditForm.aspx?" + PK;
                                break;
                            case "20":
                                PK = "gid=" + programid + "f&" + PK;
                                srcHead = "../common/NTabPageFormMul.aspx?" + PK;
                                break;
                            case "12":
                                break;
                        }
                    }
                    else
                    {
                        // For any codeap other than 01 the program's own page in its pid folder is
                        // used, whatever codept is. For example, pid sales and programid so01 give
                        // ../sales/so01f.aspx?billno=A+1.
                        if (codePt == "11" || codePt == "09")
                        {
                            srcHead = "../" + pid + "/" + programid + "f.aspx?" + PK;
                        }
                        else
                        {
                            srcHead = "../" + pid + "/" + programid + "f.aspx?" + PK;
                        }
                    }
                }
                drw = null;
            }
            // The table and provider are released once the loop has set srcHead.
            dtb.Dispose();


            objBDP.Disconnect();
            objBDP.Dispose();
        }

        /// <summary>
        /// Escapes the three request values for single-quoted literals by doubling quotes, and
        /// backslashes too on MySQL. A missing value becomes empty, so its column is compared with
        /// an empty string.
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


    }
}
