/*
 * Appends log entries to a per-day text file in an ExReport.Error folder under the application
 * base directory, creating the folder when needed. Each entry is a timestamp line, the content and
 * a blank line; the exception overload puts a non-blank title on its own line before the exception
 * text.
 */
using System;

public class MyLogHelper
{
    public static void Write(string title, Exception ex)
    {
        if (title.Trim() != "")
        {
            title = title + ":" + Environment.NewLine;
        }
        Write(title +ex.ToString());
    }

    public static void Write(object content)
    {
        string logPath = AppDomain.CurrentDomain.BaseDirectory + "ExReport.Error";
        if (!System.IO.Directory.Exists(logPath))
        {
            System.IO.Directory.CreateDirectory(logPath);
        }
        string path = logPath + @"\" + DateTime.Now.ToString("yyyy-MM-dd")+".txt";
        using (System.IO.StreamWriter objWriter = new System.IO.StreamWriter(path, true))
        {
            objWriter.WriteLine("-----" + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") + "-----");
            objWriter.WriteLine(content);
            objWriter.WriteLine();
            objWriter.Close();
        }
    }
}
