/*
 * Exports query results into Excel workbooks built from per-report templates and sends the result
 * to the browser as a download. With one report (no type parameter, or type=single), SingleProcess
 * opens the template for gid, keeps its first sheet, clones it once per data row and fills cells
 * from the apexcelsetb mapping rows. With several reports, MultiProcess builds one data query and
 * one mapping query per gid from gids and keyvals. CreateTemplateExcel then uses Excel automation
 * to assemble a workbook holding one copy of each template's first sheet per data row, and the
 * same mapping loop fills those sheets in order. Both paths turn a column letter and a 1-based row
 * into a cell, format non-string fields as numbers, save a timestamped file under common/tmp and
 * stream it through DownloadFile. Most failures are logged through MyLogHelper and go no further.
 */
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Belneren.Web.Business;
using Belneren.Web.DataAccess;
using Belneren.Web.Modular;
using NPOI.HSSF.UserModel;

namespace Belneren.Web.ExReport
{
    public partial class ExportForm : Page
    {
        private int _pageIndex;
        private int _totalPages;

        private int pageIndex
        {
            get { return _pageIndex; }
            set { _pageIndex = value; }
        }

        private int totalPages
        {
            get { return _totalPages; }
            set { _totalPages = value; }
        }

        /* 判断是单页多页标记:
         * type为空或type==single:单页
         * 其他:多页
         */
        private bool IsSingle
        {
            get
            {
                // A missing type or the exact value "single" selects single-template export; any
                // other value, including "Single" in another letter case, selects the
                // multi-template path.
                string type = Request.QueryString["type"];

                if (type != null && type != "single")
                {
                    return false;
                }

                return true;
            }
        }

        private string TemplateFileName
        {
            get
            {
                // Each read of this property runs a fresh query, and ExcelExtension reads it twice
                // per call; the excelsrc value is a file name resolved under
                // imagePreview/APEXCELSET.
                BaseDataProvider g_db = DbSelector.GetDbClass();
                string sql = "select excelsrc from apexcelseth where pgid = '" + SqlEscape(Request.QueryString["gid"]) + "'";
                object obj = g_db.ExecuteScalar(sql);
                g_db.Dispose();
                // A null scalar means no template is set up for gid; the property then throws,
                // which SingleProcess's first catch logs before returning without output.
                if (obj != null)
                {
                    return Server.MapPath("../imagePreview/APEXCELSET/" + obj.ToString());
                }
                else
                {
                    throw new Exception("没有设定模板文件！");
                }
            }
        }

        private string[] Gids
        {
            get
            {
                // Expects gids as '@'-separated report ids, e.g. "g1@g2" gives two entries; a
                // missing parameter makes Split throw on null.
                string gidStr = this.Request.QueryString["gids"];
                return gidStr.Split('@');
            }
        }

        private ArrayList TemplateFilePaths
        {
            get
            {
                // Returns template paths in Gids order and runs one query per gid on every access.
                // A gid with no apexcelseth row is skipped, so the list lines up with Gids, and
                // with MultiProcess's table order, only when every gid has a template.
                ArrayList array = new ArrayList();
                foreach (string gid in this.Gids)
                {
                    BaseDataProvider g_db = DbSelector.GetDbClass();    
                    string sql = "select excelsrc from apexcelseth where pgid = '" + SqlEscape(gid) + "'";
                    object obj = g_db.ExecuteScalar(sql);
                    g_db.Dispose();
                    if (obj != null)
                    {
                        string templateFileName =  Server.MapPath("../imagePreview/APEXCELSET/" + obj.ToString());
                        array.Add(templateFileName);
                    }
                }
                return array;
            }
        }

        private string ExcelExtension
        {
            get {
                // Takes everything from the last '.' of the template path, e.g. ".xls". If the
                // lookup throws, or the path has no dot so Substring(-1) throws, it falls back to
                // ".xls".
                try
                {
                    return this.TemplateFileName.Substring(this.TemplateFileName.LastIndexOf('.'));
                }
                catch
                {
                    return ".xls";
                }
            }
        }
               
        private string[] Words
        {
            get
            {
                // Column letters indexed by zero-based column number: "A" is 0, "Z" is 25, "AA" is
                // 26, up to "AZ" at 51. A letter outside this list yields -1 from Array.IndexOf in
                // the fill loops.
                string[] words = new string[]{
                    "A",
                    "B",
                    "C",
                    "D",
                    "E",
                    "F",
                    "G",
                    "H",
                    "I",
                    "J",
                    "K",
                    "L",
                    "M",
                    "N",
                    "O",
                    "P",
                    "Q",
                    "R",
                    "S",
                    "T",
                    "U",
                    "V",
                    "W",
                    "X",
                    "Y",
                    "Z",
                    "AA",
                    "AB",
                    "AC",
                    "AD",
                    "AE",
                    "AF",
                    "AG",
                    "AH",
                    "AI",
                    "AJ",
                    "AK",
                    "AL",
                    "AM",
                    "AN",
                    "AO",
                    "AP",
                    "AQ",
                    "AR",
                    "AS",
                    "AT",
                    "AU",
                    "AV",
                    "AW",
                    "AX",
                    "AY",
                    "AZ"
                };
                
                return words;
            }
        }

        #region 页面事件
        protected void Page_Load(object sender, EventArgs e)
        {
            // Export runs only on the first request; a postback produces no file.
            if (!IsPostBack)
            {
                if (IsSingle)
                {
                    SingleProcess();
                }
                else
                {
                    // 随便取个文件名
                    string templateFileName = Server.MapPath("../imagePreview/APEXCELSET/Merge_"+DateTime.Now.ToString("yyMMddHHmmssfff"));
                    // The merged workbook path is timestamped to the millisecond and has no
                    // extension; CreateTemplateExcel writes it and MultiProcess then reopens it
                    // with NPOI.
                    MultiProcess(templateFileName);
                }
            }
        }
        #endregion

        #region 单页输出
        private void SingleProcess() { 
            MyLogHelper.Write("进入SingleProcess()");
            FileStream fs = null;
            HSSFWorkbook workBook = null;

            try
            {
                // Any failure to open or parse the template is logged, and the method returns
                // without sending a response.
                fs = new FileStream(this.TemplateFileName, FileMode.Open, FileAccess.Read);
                workBook = null;
                MyLogHelper.Write("开始读取模板文件");

                workBook = new HSSFWorkbook(fs);
                
            }
            catch (Exception error)
            {
                MyLogHelper.Write(error.ToString());
                MyLogHelper.Write("SingleProcess()读取模板文件出错",error);
                return;
            }
            MyLogHelper.Write("已读取模板文件");
            try
            {
                // The apmodelg record for gid supplies qryfilter, which GetRealSql fills from the
                // query string to give the data query; each row it returns becomes one sheet.
                DataRow dr = iXmlProvider.SelectSingleRecord("apmodelg", Request.QueryString["gid"]);
                string strsql = dr["qryfilter"].ToString();

                strsql = iFunctions.GetRealSql(strsql, this.Request.QueryString);

                BaseDataProvider g_db = DbSelector.GetDbClass();
                // Mapping rows with a non-empty excelcoly say which field goes into which cell;
                // rows with no target row are left out.
                string newSql = "select * from apexcelsetb where pgid= '" + SqlEscape(Request.QueryString["gid"]) + "' and excelcoly<>''";
                DataView dv = g_db.GetDataView(newSql);             
                DataView onePageDv = g_db.GetDataView(strsql);
                g_db.Dispose();

                MyLogHelper.Write("apexcelsetb.sql:" + newSql);
                MyLogHelper.Write("dv.Count:" + onePageDv.Count);
                MyLogHelper.Write("sql:" + strsql);
                // With no data rows, nothing is written and no download is sent.
                if (onePageDv.Count == 0)
                {
                    return;
                }

                // Removes sheets from the last one down to index 1, so only the first template
                // sheet remains; with 3 sheets it removes index 2, then index 1.
                int m = workBook.NumberOfSheets;
                for (; m > 1; m--)
                {
                    workBook.RemoveSheetAt(m - 1);                    
                }

                // One sheet per data row: for 3 rows the first sheet is cloned twice, giving
                // sheets named 1页, 2页 and 3页 in row order. This local shadows the totalPages
                // property.
                int totalPages = onePageDv.Count;
                for (int i = 0; i < totalPages - 1; i++)
                {
                    workBook.CloneSheet(0);
                }

                for (int i = 0; i < totalPages; i++)
                {
                    workBook.SetSheetName(i, string.Format("{0}页", i + 1));
                }
                
                // 正确定位第几列，是根据数组里的顺序而定的，一旦数组内的顺序发生变动，这里就会产生歧义
                int pageIndex = 0;
                int rowIndex = 0;
                int colIndex = 0;

                // Data row n fills sheet n, because pageIndex rises once per data row and exactly
                // that many sheets were made above.
                foreach (DataRowView onePageDvRow in onePageDv)
                {
                    HSSFSheet sheet = (HSSFSheet)workBook.GetSheetAt(pageIndex);
                    foreach (DataRowView dvRow in dv)
                    {
                        string excelcolx = dvRow["excelcolx"].ToString();
                        object oexcelcoly = dvRow["excelcoly"];
                        
                        string ftype = dvRow["ftype"].ToString();
                        string fieldName = dvRow["fid"].ToString();
                        string presion = dvRow["presion"].ToString();
                        string seperate = dvRow["separator"].ToString();
                        string nulvalue = dvRow["nulvalue"].ToString();

                        // fid names the data column; a database null is replaced with the
                        // mapping's nulvalue text before any formatting.
                        object ovalue = onePageDvRow[fieldName];
                        string value = ovalue is DBNull?nulvalue:ovalue.ToString();
                        
                        if (value == null)
                        {
                            value = "";
                        }
                        

                        // Worked case: excelcolx "C" and excelcoly "5" give colIndex 2 and
                        // rowIndex 4, i.e. cell C5. Convert.ToInt32 throws on a non-numeric
                        // excelcoly, which the outer catch logs, ending the export.
                        colIndex = Array.IndexOf(Words,excelcolx);
                        rowIndex = Convert.ToInt32(oexcelcoly) - 1;

                        // Any ftype other than "string" is treated as numeric. Empty precision and
                        // separator settings default to "0", and the value is parsed as a double
                        // and formatted with the grid format string. A value that does not parse,
                        // including an empty nulvalue, becomes an empty cell.
                        if (ftype != "string")
                        {
                            string format = "";

                            try
                            {
                                if (string.IsNullOrEmpty(presion)) { presion = "0"; }
                                if (string.IsNullOrEmpty(seperate)) { seperate = "0"; }

                                format = iFunctions.GetDataGridFormatString(presion, seperate);
                                
                                try
                                {
                                    value = string.Format(format, double.Parse(value));
                                }
                                catch
                                {
                                    value = "";
                                }
                            }
                            catch (Exception error)
                            {
                                MyLogHelper.Write("fieldName:" + fieldName);
                                MyLogHelper.Write("presion:" + presion);
                                MyLogHelper.Write("seperate:" + seperate);
                                MyLogHelper.Write("format:" + format);
                                MyLogHelper.Write("iFunctions.GetDataGridFormatString(presion, seperate)出错",error);

                                if (ftype != "string")
                                {
                                    value = "";
                                }    
                            }                            
                        }
                        // Values always go through the string overload, so numeric fields land as
                        // formatted text, not as numbers.
                        SetCellValue(sheet, rowIndex, colIndex, value);
                    }
                    pageIndex++;
                }

                // The output name is the current time to the millisecond plus the template's
                // extension. FileMode.CreateNew throws if that name already exists, and the outer
                // catch then logs it and sends no download.
                string fileName = DateTime.Now.ToString("yyyyMMddHHmmssfff") + ExcelExtension;
                string path = Server.MapPath("../common/tmp/" + fileName);

                fs = new FileStream(path, FileMode.CreateNew, FileAccess.ReadWrite);
                
                workBook.Write(fs);
                fs.Close();
                fs.Dispose();

                DownloadFile(path);
            }
            catch(Exception error)
            {
                MyLogHelper.Write("SingleProcess()出错", error);
            }
        }

        #endregion

        #region 多页输出
        private void MultiProcess(string savefile)
        {
            // Both batches are built in Gids order, one statement per gid separated by ';'. The
            // fill loop pairs table k of the data set with table k of the mapping set and with
            // template k.
            StringBuilder sbsql = new StringBuilder();
            StringBuilder sbmatchsql = new StringBuilder();
            //generate sql sentence by gids
            int index = 0;
            foreach (string gid in this.Gids)
            {
                DataRow dr = iXmlProvider.SelectSingleRecord("apmodelg", gid);
                // index tells GetNewSql which '@'-group of keyvals belongs to this gid.
                sbsql.Append(GetNewSql(dr["qryfilter"].ToString(),index) + ";");
                sbmatchsql.Append("select * from apexcelsetb where pgid= '" + SqlEscape(gid) + "' and excelcoly<>'';");
                index++;
            }
            MyLogHelper.Write("匹配表SQL:" + sbmatchsql.ToString());
            MyLogHelper.Write("数据源SQL:" + sbsql.ToString());
            //读取匹配数据表与符合模板的数据DataSet
            BaseDataProvider g_db = DbSelector.GetDbClass();
            DataSet matchds = g_db.GetDataSet(sbmatchsql.ToString());
            DataSet mergeds = g_db.GetDataSet(sbsql.ToString());
            g_db.Dispose();
            // CreateTemplateExcel must finish before the file is reopened: it writes savefile with
            // one copy of each gid's template sheet per data row, ordered by gid and then by row.
            CreateTemplateExcel(mergeds, savefile);
            FileStream fs = new FileStream(savefile, FileMode.Open, FileAccess.Read);
            HSSFWorkbook workBook = null;
            try
            {
                // If the assembled file cannot be parsed, the method returns with no log entry and
                // no download.
                workBook = new HSSFWorkbook(fs);
            }
            catch
            {
                return;
            }

            int dsIndex = 0;
            int pageIndex = 0;
            int rowIndex = 0;
            int colIndex = 0;

            // pageIndex runs across all tables. With 2 rows for the first gid and 3 for the
            // second, sheets 0–1 take the first gid's rows and sheets 2–4 the second's, matching
            // the order CreateTemplateExcel produced.
            foreach(DataTable dt in mergeds.Tables)
            {
                foreach (DataRow dr in dt.Rows)
                {
                    HSSFSheet sheet = (HSSFSheet)workBook.GetSheetAt(pageIndex);
                    // Sheets are renamed in sequence, starting at 第1页.
                    workBook.SetSheetName(pageIndex, "第" + (pageIndex + 1).ToString() + "页");
                    foreach (DataRow matchdr in matchds.Tables[dsIndex].Rows)
                    {
                        string excelcolx = matchdr["excelcolx"].ToString();
                        object oexcelcoly = matchdr["excelcoly"];
                        string ftype = matchdr["ftype"].ToString();
                        string fieldName = matchdr["fid"].ToString();
                        string presion = matchdr["presion"].ToString();
                        string seperate = matchdr["separator"].ToString();
                        string nulvalue = matchdr["nulvalue"].ToString();
                        
                        object ovalue = dr[fieldName];
                        string value = ovalue is DBNull ? nulvalue : ovalue.ToString();
                        
                        colIndex = Array.IndexOf(Words, excelcolx);
                        rowIndex = Convert.ToInt32(oexcelcoly) - 1;
                        // Unlike SingleProcess, empty precision or separator settings are passed
                        // on unchanged; a value that does not parse as a double becomes an empty
                        // cell.
                        if (ftype != "string")
                        {
                            double number;
                            value = double.TryParse(value, out number) ? string.Format(iFunctions.GetDataGridFormatString(presion, seperate), number) : "";
                        }
                        SetCellValue(sheet, rowIndex, colIndex, value);
                    }
                    pageIndex++;
                }
                dsIndex++;
            }
            // ExcelExtension reads gid, not gids, so the extension comes from that template when
            // one is found and is otherwise ".xls".
            string fileName = DateTime.Now.ToString("yyyyMMddHHmmssfff") + ExcelExtension;
            string path = Server.MapPath("../common/tmp/" + fileName);

            fs = new FileStream(path, FileMode.CreateNew, FileAccess.ReadWrite);

            workBook.Write(fs);
            fs.Close();
            fs.Dispose();

            DownloadFile(path);
        }
        #endregion

        #region 创建新模板
        /// <summary>
        /// Assembles the merged template at savefile through Excel automation, starting from an
        /// empty one-sheet workbook whose single sheet serves as an anchor for the copies.
        /// </summary>
        private void CreateTemplateExcel(DataSet dv,string savefile)
        {
            //先创建一个空模板
            try
            {
                // A write failure here is ignored and only surfaces when Excel tries to open
                // savefile, where the outer catch logs it.
                HSSFWorkbook wb = new HSSFWorkbook();
                wb.CreateSheet("第0页");
                FileStream f = new FileStream(savefile, FileMode.Create);
                wb.Write(f);
                f.Close();

            }
            catch
            {
            }
            Microsoft.Office.Interop.Excel._Application excel = null;
            Microsoft.Office.Interop.Excel.Workbooks workbooks = null;
            Microsoft.Office.Interop.Excel.Workbook workbook = null;
            Microsoft.Office.Interop.Excel.Worksheet sheet = null;

            Microsoft.Office.Interop.Excel.Workbook tempworkbook = null;
            Microsoft.Office.Interop.Excel.Worksheet tempsheet = null;
            try
            {
                object missing = System.Type.Missing;
                excel = new Microsoft.Office.Interop.Excel.Application();
                workbooks = excel.Workbooks;
                workbook = workbooks.Open(savefile, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing);
                //选取第一个表
                sheet = (Microsoft.Office.Interop.Excel.Worksheet)(workbook.Sheets[1]);

                // Tables are walked from last to first, and each copy goes right after the anchor,
                // so later copies end up in front. With tables of 2 and 1 rows: table 1 gives
                // anchor,T1; table 0 then gives anchor,T0,T0,T1; deleting the anchor leaves
                // T0,T0,T1, the order MultiProcess fills.
                for (int i = dv.Tables.Count - 1; i >= 0;i-- )
                {
                    // TemplateFilePaths is queried again on each pass, and its index i must match
                    // table i.
                    tempworkbook = workbooks.Open(TemplateFilePaths[i].ToString(), missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing);
                    tempsheet = (Microsoft.Office.Interop.Excel.Worksheet)(tempworkbook.Sheets[1]);
                    for (int j = dv.Tables[i].Rows.Count; j > 0; j--)
                    {
                        // Worksheet.Copy takes (Before, After); passing the anchor as After
                        // inserts each copy immediately after the first sheet.
                        tempsheet.Copy(missing, sheet);
                    }
                    // Each template workbook is released and closed without saving before the next
                    // one is opened.
                    ReleaseObj(tempsheet);
                    tempsheet = null;
                    tempworkbook.Close(false, missing, missing);
                    ReleaseObj(tempworkbook);
                    tempworkbook = null;
                }
                // Removes the anchor so the saved workbook holds only copies; a table with zero
                // rows contributes no sheets.
                sheet.Delete();
                //保存 
                workbook.Save();

            }
            catch (Exception error)
            {
                MyLogHelper.Write("CreateTemplateExcel()出错", error);
            }
            finally
            {
                // Quit and the COM releases run even after an error. Objects are released from the
                // innermost ones out to the application, and a full collection follows.
                if (excel != null)
                {
                    excel.Quit();
                }

                //释放资源       
                ReleaseObj(tempsheet);
                ReleaseObj(tempworkbook);
                ReleaseObj(sheet);
                ReleaseObj(workbook);
                ReleaseObj(workbooks);
                ReleaseObj(excel);
                CollectObj();
            }
        }
        #endregion

        #region Other
        /// <summary>
        /// 将sql中的gid替换到sql中，主要采用与单据输出，组合不同单据的多模板输出的模式
        /// </summary>
        /// <param name="filter">sql</param>
        /// <param name="gidIndex">gid在keyvals中的序号</param>
        private string GetNewSql(string filter,int gidIndex)
        {
            try
            {
                // keyvals holds one '@'-separated group per gid, each a '|'-separated list of
                // key,value pairs split at the first comma. Example: keyvals "id,5|no,A1@id,7"
                // with gidIndex 1 selects "id,7", and both @@id#r@@ and @@id#e@@ become 7.
                string keyvals = Request.QueryString["keyvals"];
                string[] keyvalGroup = keyvals.Split('@');
                string gidkeyval = keyvalGroup[gidIndex];

                foreach (string str in gidkeyval.Split('|'))
                {
                    int index = str.IndexOf(',');
                    string key = str.Substring(0, index).Trim();
                    // Single quotes in the value are doubled before it is placed into the SQL
                    // text.
                    string value = SqlEscape(str.Substring(index + 1).Trim());

                    filter = filter.Replace("@@" + key + "#r@@", value);
                    filter = filter.Replace("@@" + key + "#e@@", value);
                }
                return filter;
            }
            catch
            {
                // filter already holds any replacements made before the exception. A missing
                // keyvals, too few groups or a pair without a comma therefore return a partly
                // filled query rather than failing.
                return filter;
            }
        }
        
        /// <summary>
        /// 往单元格里设置值
        /// </summary>
        private void SetCellValue(HSSFSheet sheet,int rowindex,int colindex,string value)
        {
            try
            {
                // The row must already exist in the template sheet; a missing row makes GetCell
                // throw, and the value is dropped with only a log entry. A missing cell is
                // created.
                HSSFRow row = (HSSFRow)sheet.GetRow(rowindex);
                HSSFCell cell = (HSSFCell)row.GetCell(colindex);

                if (cell == null)
                {
                    cell = (HSSFCell)row.CreateCell(colindex);
                }
                
                cell.SetCellValue(value);
            }
            catch (Exception error)
            {
                MyLogHelper.Write("SetCellValue()出错",error);
            }
        }

        /// <summary>
        /// 往单元格里设置值 
        /// </summary>
        private void SetCellValue(HSSFSheet sheet,int row,int col,double value)
        {
            try
            {
                // Both the row and the cell must already exist; otherwise the exception is logged
                // and the value is skipped.
                sheet.GetRow(row).GetCell(col).SetCellValue(value);
            }
            catch (Exception error)
            {
                MyLogHelper.Write("SetCellValue()出错",error );
            }
        }

        /// <summary>
        /// 文件下载
        /// </summary>
        private void DownloadFile(string filePath)
        {            
            try
            {
                // The whole file is read into memory before anything is written to the response.
                using (FileStream fileStream = System.IO.File.OpenRead(filePath))
                {
                    int FileSize;
                    byte[] buffer;
                    
                    FileSize = (int)fileStream.Length;
                    using (BinaryReader r = new BinaryReader(fileStream))
                    {
                        buffer = r.ReadBytes(FileSize);
                    }

                    // Clearing discards output buffered so far, before the file bytes are written.
                    Response.Clear();
                    this.Response.Buffer = true;
                    
                    Response.AddHeader("content-disposition", string.Format("attachment;filename={0}", Path.GetFileName(filePath)));
                    // The MIME type is "application/" plus the extension without its dot, e.g.
                    // ".xls" gives application/xls. A path with no extension makes Substring
                    // throw, which the catch logs.
                    Response.ContentType = "application/" + Path.GetExtension(filePath).Substring(1);
                    this.Response.BinaryWrite(buffer);
                }
            }
            catch (Exception error)
            {                
                MyLogHelper.Write("DownloadFile()出错", error);
            }
        }

        private void ReleaseObj(object obj)
        {
            // Only COM wrappers are released; nulls and other objects are ignored, so the finally
            // block can pass objects that were never created.
            if (obj != null && System.Runtime.InteropServices.Marshal.IsComObject(obj))
            {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj);
            }
            obj = null;
        }
        private void CollectObj()
        {
            GC.Collect();
        }

        /// <summary>
        /// Doubles single quotes, e.g. O'Neil becomes O''Neil, for values placed inside quoted SQL
        /// literals; null is returned unchanged.
        /// </summary>
        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }
        #endregion
    }
}
