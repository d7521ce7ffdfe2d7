/*
 * Parses an XML command string into a DataSet and acts on two kinds of row in it: each importexcel
 * row names a database type, a connection string, a target table, an Excel file and a list of
 * column names, and each sendmail row is handed to iMessage.SendMail. For an import, Start opens
 * the workbook through OLE DB using ExcelConnectionString, reads one sheet into memory, renames
 * its columns and passes the table to the SaveDataTable overload for SQL Server or PostgreSQL.
 * Both overloads write one sheet row per command, deleting by primary key before inserting, and
 * report progress through ProcessOnChanged as ProcessMessage objects wrapped in ProcessEventArgs.
 * The totalCount field is set in Start before a save begins and is read by the save loop for every
 * progress message. Any exception that reaches Start is logged and ends the run, skipping later
 * import rows and all mail rows.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Data;
using System.Data.OleDb;
using System.Security.Principal;
using System.Net.Sockets;
using ZendaZa;
using Npgsql;

namespace BelnerenWebBusiness
{
    /// <summary>
    /// Each instance holds one XML command string, and no work happens until Start is called.
    /// Subscribers to ProcessOnChanged are called synchronously on the thread running Start.
    /// </summary>
    public class ProcessData
    {
        /// <summary>
        /// Only stores the XML. Parsing waits for Start, so a null or empty string here makes Start
        /// return without doing anything.
        /// </summary>
        public ProcessData(string XmlString)
        {
            _XmlString = XmlString;

        }
        /// <summary>
        /// This nested delegate is also named EventHandler, so inside this class that name refers
        /// to it rather than to System.EventHandler.
        /// </summary>
        public delegate void EventHandler(object sender,ProcessEventArgs e);
        /// <summary>
        /// Raised only through _ProcessOnChanged, which drops messages whose text is null or empty.
        /// </summary>
        public event EventHandler ProcessOnChanged;

        private string _XmlString="";
        public string Key = "";
        public Socket senderSocket;
        public void Start()
        {

            if (string.IsNullOrEmpty(_XmlString))
            {
                return;
            }
            try
            {
                string dbtype;
                string connectstring;
                string tbname;
                string filepath;
                string columns;
                string[] cols;

                // InferSchema builds tables from the element names, so each repeated importexcel
                // or sendmail element becomes a row and its child elements become columns. If a
                // child element such as cols is absent from every row, the dr[...] lookups below
                // throw, and the outer catch logs the error.
                StringReader sr = new StringReader(_XmlString);
                DataSet ds = new DataSet();
                ds.ReadXml(sr, XmlReadMode.InferSchema);

                if (ds.Tables.Contains("importexcel"))
                {
                    foreach (DataRow dr in ds.Tables["importexcel"].Rows)
                    {
                        dbtype = dr["dbtype"].ToString();
                        connectstring = dr["connectstring"].ToString();
                        tbname = dr["tbname"].ToString();
                        filepath = dr["filepath"].ToString();

                        // Names are split on ';' and applied by position to the sheet's columns.
                        // With "a;;c" the second column keeps its default name, and entries beyond
                        // the sheet's column count are ignored.
                        columns = dr["cols"].ToString();
                        cols = columns.Split(';');

                        // A path that does not exist skips this import row silently, with no
                        // message or log entry.
                        if (File.Exists(filepath))
                        {
                            string excelConnectionString = ExcelConnectionString(filepath);
                            OleDbConnection excelConnection = new OleDbConnection(excelConnectionString);
                            excelConnection.Open();
                            // Takes the first schema row whose TABLE_NAME ends in '$' and brackets
                            // it in the select. If no such sheet exists, indexing [0] throws and
                            // Start's catch handles it.
                            string excelsqlTableName = excelConnection.GetSchema("Tables").Select("TABLE_NAME like '%$'")[0]["TABLE_NAME"].ToString();

                            string excelselectsql = "select * from [" + excelsqlTableName + "]";
                            OleDbDataAdapter excelda = new OleDbDataAdapter(excelselectsql, excelConnection);
                            DataSet excelds = new DataSet();
                            // Fill loads every row into memory, so the connection can be closed
                            // straight away. Later steps work only on excelds.
                            excelda.Fill(excelds);
                            excelConnection.Close();
                            if (ds.Tables.Count > 0)
                            {
                                DataTable dt = excelds.Tables[0];
                                if (dt.Rows.Count > 0)
                                {
                                    // Index 1 is removed before index 0 so both indexes still
                                    // point at the sheet's first two rows. In the reverse order,
                                    // removing 0 shifts the rows and the second call would drop
                                    // the original third row.
                                    dt.Rows.RemoveAt(1);
                                    dt.Rows.RemoveAt(0);
                                }
                                // Counted after the two rows are removed, so a sheet read as 12
                                // rows gives totalCount 10. The save loop reads this field for
                                // each progress message.
                                totalCount = dt.Rows.Count;

                                ProcessMessage _ProcessMessage = new ProcessMessage();
                                _ProcessMessage.Message = "開始導入數据";
                                _ProcessMessage.totalCount = totalCount;
                                _ProcessMessage.importedCount = 0;
                                _ProcessOnChanged(_ProcessMessage);

                                for (int i = 0; i < cols.Length; i++)
                                {
                                    if (i < dt.Columns.Count)
                                    {
                                        if (cols[i] != "")
                                        {
                                            dt.Columns[i].ColumnName = cols[i];
                                        }
                                    }
                                }

                                // Only the values "pgsql" and "sqlserver" lead to a save. The
                                // comparison is exact, so "PgSql" or any other value writes
                                // nothing to the database.
                                if (dbtype == "pgsql")
                                {
                                    PgSqlProvider db = new PgSqlProvider(connectstring);
                                    iCount = 0;
                                    // This is a blocking call that raises one progress event per
                                    // sheet row before it returns. The provider's connection is
                                    // closed only after the call comes back.
                                    SaveDataTable(db, dt, tbname);
                                    db.CloseConnection();
                                }
                                if (dbtype == "sqlserver")
                                {
                                    SqlProvider db = new SqlProvider(connectstring);
                                    iCount = 0;
                                    SaveDataTable(db, dt, tbname);
                                    db.CloseConnection();
                                }

                                // The closing message sets importedCount to totalCount and leaves
                                // failureCount at zero. Its processPercent is therefore 100
                                // whenever totalCount is nonzero.
                                _ProcessMessage = new ProcessMessage();
                                _ProcessMessage.Message = "完成";
                                _ProcessMessage.totalCount = totalCount;
                                _ProcessMessage.importedCount = totalCount;
                                _ProcessOnChanged(_ProcessMessage);
                            }
                            excelds.Dispose();

                        }
                    }
                }
                // Mail rows are handled only after every import row is done, and only if nothing
                // in the import threw past the save methods.
                if (ds.Tables.Contains("sendmail"))
                {
                    foreach (DataRow dr in ds.Tables["sendmail"].Rows)
                    {
                        string mailtitle = dr["mailtitle"].ToString();
                        string mailto = dr["mailto"].ToString();
                        string mailmemo = dr["mailmemo"].ToString();
                        iMessage.SendMail(mailto, mailtitle, mailmemo);
                    }
                }
                ds.Dispose();

            }
            catch (Exception ex)
            {
                // Logs the whole exception, including the stack trace. The run stops here, and
                // nothing else is raised to the caller.
                iMessage.WriteLog("Start():" + ex.ToString(), false);
            }

        }

        // 連接字符串
        string excelConnectionFormat = "Provider=Microsoft.{0}.OLEDB.{1};Data Source={2};Extended Properties=\"Excel {3};HDR=no;IMEX=1\"";

        /// <summary>
        /// Fills the format's four slots with the provider name, provider version, path and Excel
        /// version. For "book.xls" that gives Jet 4.0 with Excel 8.0, and for "book.xlsx" Ace 12.0
        /// with Excel 12.0. HDR=no reads the first sheet row as data, and IMEX=1 reads mixed-type
        /// columns as text.
        /// </summary>
        public string ExcelConnectionString(string filepath)
        {
            if (filepath == string.Empty)
            {
                return string.Empty;
            }
            else
            {
                FileInfo myInfo = new FileInfo(filepath);

                // The extension check is case-sensitive, so "BOOK.XLS" falls through to the empty
                // result. Opening a connection with that empty string then fails inside Start's
                // try block.
                if (myInfo.Extension.Equals(".xls"))
                {
                    return string.Format(excelConnectionFormat, "Jet", "4.0", filepath, "8.0");
                }
                else if (myInfo.Extension.Equals(".xlsx"))
                {
                    return string.Format(excelConnectionFormat, "Ace", "12.0", filepath, "12.0");
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// This is the single place where the event is raised. It checks for subscribers first, so
        /// a ProcessData with no listener runs without error.
        /// </summary>
        private void _ProcessOnChanged(ProcessMessage _ProcessMessage)
        {

            if (ProcessOnChanged != null && _ProcessMessage.Message != "" && _ProcessMessage.Message != null)
            {
                ProcessOnChanged(this, new ProcessEventArgs(_ProcessMessage));
            }
        }

        /// <summary>
        /// Copies the sheet table and trims the target table's schema to the columns that exist in
        /// both. It then builds and runs one delete-plus-insert command per sheet row on a single
        /// shared command and connection. Progress is reported after every row, whether that row
        /// was imported, failed or skipped.
        /// </summary>
        private void SaveDataTable(SqlProvider db, DataTable FieldValues, string TableName)
        {
            // Runs before anything else because TableName is concatenated into the SQL text
            // instead of being passed as a parameter.
            CheckTableName(TableName);
            DataTable tb = new DataTable();
            tb = FieldValues.Copy();
            DataTable dt = new DataTable();
            DataTable schema = db.GetDataTableSchemaOnly(TableName);
            dt = schema.Copy();
            // The loop walks the original schema and removes columns from the copy dt. This avoids
            // changing the collection being enumerated. Afterwards dt holds only the target
            // columns that have a same-named sheet column.
            foreach (DataColumn dc in schema.Columns)
            {
                if (tb.Columns.IndexOf(dc.ColumnName) == -1)
                {
                    dt.Columns.Remove(dc.ColumnName);
                }
            }
            tb.AcceptChanges();
            dt.AcceptChanges();
            schema.Dispose();
            using (System.Data.SqlClient.SqlCommand sqlCmd = new System.Data.SqlClient.SqlCommand())
            {
                // The connection is opened before the try block, so a failure to open reaches
                // Start's catch rather than the log call below.
                db.OpenConnection();
                sqlCmd.Connection = db.GetConnection();
                string c = "";
                try
                {
                    object o;
                    int importedCount = 0;
                    int failureCount = 0;
                    foreach (DataRow dr in tb.Rows)
                    {
                        // The same command object is reused for every row, so the previous row's
                        // parameters must be cleared first.
                        sqlCmd.Parameters.Clear();
                        string FieldNamestr = "";
                        string FieldValuestr = "";
                        c = "";

                        bool isKey = false;
                        bool isReadOnly = false;
                        bool isAutoIncrement = false;
                        foreach (DataColumn dc in dt.Columns)
                        {
                            isKey = false;
                            isReadOnly = false;
                            isAutoIncrement = false;
                            string ColumnName = dc.ColumnName;
                            isReadOnly = dc.ReadOnly;
                            isAutoIncrement = dc.AutoIncrement;
                            // Key columns come from dt.PrimaryKey and are matched
                            // case-insensitively. Each match adds "col=@col and " to the delete
                            // condition in c.
                            foreach (DataColumn pk in dt.PrimaryKey)
                            {
                                if (ColumnName.ToLower() == pk.ColumnName.ToLower())
                                {
                                    isKey = true;
                                    c += "" + ColumnName + "=@" + ColumnName + " and ";
                                    break;
                                }
                            }
                            // Only writable, non-auto-increment columns can go into the insert. A
                            // DBNull cell leaves its column out entirely, so the database supplies
                            // that column's value.
                            if (!isReadOnly && !isAutoIncrement)
                            {
                                o = dr[ColumnName];
                                if (!(o is DBNull))
                                {
                                    if (FieldNamestr == "")
                                    {
                                        FieldNamestr = ColumnName;
                                    }
                                    else
                                    {
                                        FieldNamestr = FieldNamestr + "," + ColumnName;
                                    }

                                    if (FieldValuestr == "")
                                    {
                                        FieldValuestr = "@" + ColumnName + "";
                                    }
                                    else
                                    {
                                        FieldValuestr = FieldValuestr + ",@" + ColumnName + "";
                                    }
                                    // Values bound for numeric columns pass through decimal first.
                                    // A cell "12.7" going to an Int32 column becomes 13, and a
                                    // non-numeric cell such as "abc" becomes 0. Text is parsed
                                    // with the current culture, and other types, such as strings
                                    // and dates, are bound unchanged.
                                    switch (dc.DataType.ToString())
                                    {
                                        case "System.Decimal":
                                        case "System.Double":
                                        case "System.Single":
                                            if (IsNumeric(o))
                                            {
                                                o = Convert.ToDecimal(o);
                                            }
                                            else
                                            {
                                                o = 0;
                                            }
                                            break;
                                        case "System.Byte":
                                        case "System.Int16":
                                        case "System.Int32":
                                        case "System.Int64":
                                            if (IsNumeric(o))
                                            {
                                                o = Convert.ToInt64(Convert.ToDecimal(o));
                                            }
                                            else
                                            {
                                                o = 0;
                                            }
                                            break;
                                    }
                                    //使用參數化更能防sql注入
                                    System.Data.SqlClient.SqlParameter paF = new System.Data.SqlClient.SqlParameter("@" + ColumnName + "", o);
                                    sqlCmd.Parameters.Add(paF);
                                }
                            }
                            else
                            {
                                // A read-only or auto-increment key still gets a parameter, even
                                // when its value is DBNull, so that the delete's where clause can
                                // bind it.
                                if (isKey)
                                {
                                    o = dr[ColumnName];
                                    System.Data.SqlClient.SqlParameter paF = new System.Data.SqlClient.SqlParameter("@" + ColumnName + "", o);
                                    sqlCmd.Parameters.Add(paF);
                                }
                            }
                        }
                        if (c != "")
                        {
                            // Cutting 4 characters removes "and " but keeps the space before it.
                            // For example, "id=@id and " becomes "id=@id ", giving "delete from T
                            // where id=@id ;".
                            c = c.Substring(0, c.Length - 4);
                            c = "delete from " + TableName + " where " + c + ";";
                        }

                        if (FieldNamestr != "")
                        {
                            // The delete and the insert are sent as one batch, so a row whose key
                            // already exists is replaced. A row with no insertable values skips
                            // both statements and is counted neither as imported nor as failed.
                            string query = c + "insert into " + TableName + "(" + FieldNamestr + ") values (" + FieldValuestr + ")";
                            // A failed row is counted and logged, and the loop moves on to the
                            // next row.
                            try
                            {
                                sqlCmd.CommandText = query;
                                sqlCmd.ExecuteNonQuery();
                                importedCount++;
                            }
                            catch (Exception ex)
                            {
                                failureCount++;
                                iMessage.WriteLog(ex.ToString());
                            }
                        }
                        ProcessMessage _ProcessMessage = new ProcessMessage();
                        _ProcessMessage.Message = "處理中...";
                        _ProcessMessage.totalCount = totalCount;
                        _ProcessMessage.importedCount = importedCount;
                        _ProcessMessage.failureCount = failureCount;
                        _ProcessOnChanged(_ProcessMessage);
                    }

                }
                catch (Exception ex)
                {
                    iMessage.WriteLog(ex.Message);
                }
                finally
                {
                    sqlCmd.Dispose();
                    tb.Dispose();
                    dt.Dispose();

                }
            }
        }
        private void SaveDataTable(PgSqlProvider db, DataTable FieldValues, string TableName)
        {
            CheckTableName(TableName);
            DataTable tb = new DataTable();
            tb = FieldValues.Copy();
            DataTable dt = new DataTable();
            // Columns and key flags come from whatever the provider's schema table reports. If no
            // primary key is reported, c stays empty and rows are only inserted, never replaced.
            DataTable schema = db.GetDataTableSchemaOnly(TableName);
            dt = schema.Copy();
            foreach (DataColumn dc in schema.Columns)
            {
                if (tb.Columns.IndexOf(dc.ColumnName) == -1)
                {
                    dt.Columns.Remove(dc.ColumnName);
                }
            }
            // AcceptChanges leaves both copies with unchanged row states. The loop reads only the
            // values, so this has no effect on what gets written.
            tb.AcceptChanges();
            dt.AcceptChanges();
            schema.Dispose();
            using (NpgsqlCommand sqlCmd = new NpgsqlCommand())
            {
                db.OpenConnection();
                sqlCmd.Connection = db.GetConnection();
                string c = "";
                try
                {
                    object o;
                    int importedCount = 0;
                    int failureCount = 0;
                    foreach (DataRow dr in tb.Rows)
                    {
                        sqlCmd.Parameters.Clear();

                        string FieldNamestr = "";
                        string FieldValuestr = "";
                        c = "";

                        bool isKey = false;
                        bool isReadOnly = false;
                        bool isAutoIncrement = false;
                        foreach (DataColumn dc in dt.Columns)
                        {
                            isKey = false;
                            isReadOnly = false;
                            isAutoIncrement = false;
                            string ColumnName = dc.ColumnName;
                            isReadOnly = dc.ReadOnly;
                            isAutoIncrement = dc.AutoIncrement;
                            foreach (DataColumn pk in dt.PrimaryKey)
                            {
                                if (ColumnName.ToLower() == pk.ColumnName.ToLower())
                                {
                                    isKey = true;
                                    // Key names are written into SQL exactly as the schema reports
                                    // them, without quoting. Each added piece ends in " and ",
                                    // which is trimmed below.
                                    c += "" + ColumnName + "=@" + ColumnName + " and ";
                                    break;
                                }
                            }
                            if (!isReadOnly && !isAutoIncrement)
                            {
                                o = dr[ColumnName];

                                if (!(o is DBNull))
                                {
                                    if (FieldNamestr == "")
                                    {
                                        FieldNamestr = ColumnName;
                                    }
                                    else
                                    {
                                        FieldNamestr = FieldNamestr + "," + ColumnName;
                                    }

                                    if (FieldValuestr == "")
                                    {
                                        FieldValuestr = "@" + ColumnName;
                                    }
                                    else
                                    {
                                        FieldValuestr = FieldValuestr + ",@" + ColumnName;
                                    }
                                    // The conversion rules match the SQL Server overload. A
                                    // boolean cell bound to a numeric column becomes 1 or 0,
                                    // because Convert.ToDecimal accepts booleans.
                                    switch (dc.DataType.ToString())
                                    {
                                        case "System.Decimal":
                                        case "System.Double":
                                        case "System.Single":
                                            if (IsNumeric(o))
                                            {
                                                o = Convert.ToDecimal(o);
                                            }
                                            else
                                            {
                                                o = 0;
                                            }
                                            break;
                                        case "System.Byte":
                                        case "System.Int16":
                                        case "System.Int32":
                                        case "System.Int64":
                                            if (IsNumeric(o))
                                            {
                                                o = Convert.ToInt64(Convert.ToDecimal(o));
                                            }
                                            else
                                            {
                                                o = 0;
                                            }
                                            break;
                                    }
                                    //使用參數化更能防sql注入
                                    NpgsqlParameter paF = new NpgsqlParameter("@" + ColumnName, o);
                                    sqlCmd.Parameters.Add(paF);
                                }
                            }
                            else
                            {
                                if (isKey)
                                {
                                    o = dr[ColumnName];
                                    NpgsqlParameter paF = new NpgsqlParameter("@" + ColumnName, o);
                                    sqlCmd.Parameters.Add(paF);
                                }
                            }
                        }
                        if (c != "")
                        {
                            // The same 4-character trim as in the other overload leaves "where
                            // id=@id ;".
                            c = c.Substring(0, c.Length - 4);
                            c = "delete from " + TableName + " where " + c + ";";
                        }
                        if (FieldNamestr != "")
                        {
                            string query = c + "insert into " + TableName + "(" + FieldNamestr + ") values (" + FieldValuestr + ")";
                            try
                            {
                                sqlCmd.CommandText = query;
                                sqlCmd.ExecuteNonQuery();
                                importedCount++;
                            }
                            catch (Exception ex)
                            {
                                failureCount++;
                                iMessage.WriteLog(ex.ToString());
                            }
                        }

                        // A new message object is created per row. Subscribers that keep a
                        // reference see that row's counts, not later ones.
                        ProcessMessage _ProcessMessage = new ProcessMessage();

                        _ProcessMessage.Message = "處理中...";
                        _ProcessMessage.totalCount = totalCount;
                        _ProcessMessage.importedCount = importedCount;
                        _ProcessMessage.failureCount = failureCount;
                        _ProcessOnChanged(_ProcessMessage);
                    }

                }
                catch (Exception ex)
                {
                    iMessage.WriteLog(ex.Message);
                }
                finally
                {
                    sqlCmd.Dispose();
                    tb.Dispose();
                    dt.Dispose();

                }
            }
        }
        /// <summary>
        /// Allows letters, digits, '_' and '.', so "dbo.Orders" and "public.orders" pass, while any
        /// space, quote or ';' throws ArgumentException. Letters from any script pass, and an empty
        /// name passes the check.
        /// </summary>
        private static void CheckTableName(string TableName)
        {
            foreach (char ch in TableName)
            {
                if (!char.IsLetterOrDigit(ch) && ch != '_' && ch != '.')
                {
                    throw new ArgumentException("TableName");
                }
            }
        }
        /// <summary>
        /// Probes by conversion and treats any exception as "not numeric". A DateTime gives false,
        /// a bool gives true, and a numeric string depends on the current culture.
        /// </summary>
        private bool IsNumeric(object oText)
        {
            try
            {
                Convert.ToDecimal(oText);
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Written by Start before each save and read by the save loops for their progress
        /// messages.
        /// </summary>
        int totalCount;
        int iCount;

    }
    /// <summary>
    /// 消息处理方法的事件
    /// </summary>
    public class ProcessEventArgs : EventArgs, IDisposable
    {
        /// <summary>
        /// Holds a reference to the message it was created with. Data returns that same object, and
        /// the event args have no resources to release.
        /// </summary>
        private ProcessMessage _returnMessage;
        public ProcessEventArgs(ProcessMessage returnMessage)
        {
            _returnMessage = returnMessage;
        }
        public ProcessMessage Data
        {
            get { return _returnMessage; }
        }
        /// <summary>
        /// Only suppresses finalization. Neither class has a finalizer or anything to free.
        /// </summary>
        public void Dispose()
        {
            System.GC.SuppressFinalize(this);
        }
    }
    /// <summary>
    /// 處理消息的结构
    /// </summary>
    public class ProcessMessage : IDisposable
    {
        /// <summary>
        /// Defaults to an empty string, and _ProcessOnChanged raises no event for a message whose
        /// text was never set.
        /// </summary>
        public string Message = "";
        public int totalCount;
        public int importedCount;
        public int failureCount;
        /// <summary>
        /// Divides in integer arithmetic before converting, so 2 imported of 3 gives 200/3 = 66 and
        /// returns 66.0, never 66.67. A totalCount of zero returns 0 instead of dividing by zero.
        /// </summary>
        public double processPercent
        {
            get
            {
                if (totalCount != 0)
                {
                    return Convert.ToDouble((importedCount * 100) / totalCount);
                }
                else
                {
                    return 0;
                }
            }
        }
        public void Dispose()
        {
            System.GC.SuppressFinalize(this);
        }
    }
}
