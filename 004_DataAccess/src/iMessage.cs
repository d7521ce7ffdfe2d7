/*
 * Appends log entries as XML fragments to SystemLog.xml in the settings folder and reads them back
 * into a DataTable. Writing swallows every failure, and reading returns null when the file is
 * missing or cannot be parsed.
 */
using System;
using System.IO;
using System.Text;
using System.Data;
namespace DataAccess
{
	/// <summary>
	/// 日志类
	/// </summary>

	public class iMessage
	{
        public enum LogType
        {
            Message,
            Error
        }

        public static string RunPath = SystemSettings.SavePath;

        /// <summary>
        /// Both paths are fixed when the type is first used, so changing SystemSettings.SavePath
        /// later does not move the log. RunPath is declared first, so it is set before FilePath
        /// reads it.
        /// </summary>
        public static string FilePath = RunPath + "SystemLog.xml";
		public iMessage()
		{
		}
        public static void LogErr(string ErrString, LogType ErrType)
		{
            try
            {
                StreamWriter sw = new StreamWriter(FilePath, true, Encoding.UTF8);
                string s = "<Log><ddate>{0}</ddate><dtime>{1}</dtime><message><![CDATA[{2}]]></message><logtype>{3}</logtype></Log>";
                s = string.Format(s, DateTime.Now.ToString("yyyy-MM-dd"), DateTime.Now.ToString("HH:mm:ss"),ErrString,ErrType.ToString());
                sw.Write(s);
                sw.Dispose();
            }
            catch (Exception ex)
            {
                
            }
		}
        

        public static void LogErr(string ErrString)
        {
            LogErr(ErrString, LogType.Message);
        }

        public static DataTable SelectLog()
        {
       
            if (!File.Exists(FilePath))
                return null;
            string strXML = File.ReadAllText(FilePath);
            // The file holds a run of Log elements with no single root, so a wrapping element is
            // added before parsing.
            strXML = "<Log>" + strXML + "</Log>";
            StringReader sd = new StringReader(strXML);
            try
            {
                DataTable table = new DataTable();
                using (DataSet ds = new DataSet())
                {
                    ds.ReadXml(sd);
                    sd = null;
                    table = ds.Tables["Log"].Copy();
                }
                return table;
            }
            catch (Exception err)
            {
                return null;
            }
        }
	}
}
