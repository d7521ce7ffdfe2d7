// Stand-in for a SQL Server Reporting Services report server, which can't run here. 023's viewers
// (rsReportViewer, rsReportViewerWithCretiria) open its URL access address in a frame or window:
//   {RSservername = /ReportServer?}/{pid}Report/{gid}&key=value…&rc:Toolbar=…&rc:LinkTarget=…&rc:Parameters=false
// This handler (web.config: path "ReportServer") answers that address. The .rdl report definitions of a
// real server are not here, so a report is the program's own report query, apmodelg[gid].qryfilter
// ("sql;table;sql;table…", as 008's viewer reads it), with @key#r@ (the value), @key#e@ (the value, or
// "zzzz…" when empty) and @key#s@ (Session) filled from the address, shown as HTML tables.
using System;
using System.Collections.Specialized;
using System.Data;
using System.Web;
using Belneren.Web.DataAccess;

namespace ReportServer
{
    public class ReportServerHandler : IHttpHandler
    {
        public bool IsReusable { get { return true; } }

        public void ProcessRequest(HttpContext context)
        {
            NameValueCollection query = context.Request.QueryString;
            string path = query[null] ?? "";                       // "/{pid}Report/{gid}"
            if (PublishedReport.Render(context, path)) return;     // a report published to the catalog (ReportCatalog.cs)
            string gid = path.Substring(path.LastIndexOf('/') + 1);
            DataRow dr = gid == "" ? null : iXmlProvider.SelectSingleRecord("apmodelg", gid);
            if (dr == null || Convert.ToString(dr["qryfilter"]) == "")
            {
                context.Response.StatusCode = 404;
                context.Response.Write("The item '" + HttpUtility.HtmlEncode(path) + "' cannot be found.");
                return;
            }
            HttpResponse w = context.Response;
            w.ContentType = "text/html";
            w.Charset = "utf-8";
            w.Write("<html><head><meta charset=\"utf-8\"><title>" + HttpUtility.HtmlEncode(gid) + "</title></head><body>");
            w.Write("<h3>" + HttpUtility.HtmlEncode(path) + "</h3>");
            BaseDataProvider db = DbSelector.GetDbClass();
            try
            {
                string[] parts = Convert.ToString(dr["qryfilter"]).Split(';');
                for (int i = 0; i < parts.Length; i += 2)
                {
                    if (parts[i].Trim() == "") continue;
                    DataTable t = db.GetDataTable(RealSql(parts[i], query, context));
                    w.Write("<table border=\"1\" cellspacing=\"0\" id=\"" + HttpUtility.HtmlAttributeEncode(i + 1 < parts.Length ? parts[i + 1] : "table") + "\"><tr>");
                    foreach (DataColumn c in t.Columns) w.Write("<th>" + HttpUtility.HtmlEncode(c.ColumnName) + "</th>");
                    w.Write("</tr>");
                    foreach (DataRow r in t.Rows)
                    {
                        w.Write("<tr>");
                        foreach (object v in r.ItemArray) w.Write("<td>" + HttpUtility.HtmlEncode(Convert.ToString(v)) + "</td>");
                        w.Write("</tr>");
                    }
                    w.Write("</table>");
                }
            }
            finally
            {
                db.Disconnect();
                db.Dispose();
            }
            if (query["rc:Toolbar"] == "false") w.Write("<script type=\"text/javascript\">window.print();</script>");
            w.Write("</body></html>");
        }

        static string RealSql(string sql, NameValueCollection values, HttpContext context)
        {
            string real = "";
            foreach (string e in sql.Split('@'))
            {
                string[] kv = e.Split('#');
                if (kv.Length < 2) { real += e; continue; }
                string v;
                switch (kv[1].ToLower())
                {
                    case "r": v = values[kv[0]] ?? ""; break;
                    case "e": v = values[kv[0]] ?? ""; if (v.Trim() == "") v = "zzzzzzzzzzzzzzzzzzzzzzzzzzzzzzz"; break;
                    case "s": real += Convert.ToString(context.Session == null ? null : context.Session[kv[0]]); continue;
                    default: real += e; continue;
                }
                real += v.Replace("'", "''");
            }
            return real;
        }
    }
}
