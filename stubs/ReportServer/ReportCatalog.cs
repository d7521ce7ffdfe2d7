// Stand-in for the catalog of a SQL Server Reporting Services report server: what its web service
// ReportService.asmx keeps and what URL access shows of it. 019's iRpsPublish publishes through the proxy
// stand-in stubs/ReportService (Belneren.Web.Gen.ReportService.ReportingService), which posts each call here
// (web.config: path "reportservice.asmx", ?op=FindItems|CreateFolder|CreateDataSource|
// CreateReport). The catalog is kept on disk under the site's App_Data/ReportServer: a folder is a folder,
// a shared data source a <name>.rds (its definition as XML), a report its <name>.rdl as published.
// ReportServerHandler shows a published report first (PublishedReport.Render): the data sets of its .rdl
// (Query/CommandText with its QueryParameters, Fields) run on the connection of its data source, as
// HTML tables.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using System.Web;
using System.Xml;
using Belneren.Web.DataAccess;

namespace ReportServer
{
    public class ReportServiceHandler : IHttpHandler
    {
        public bool IsReusable { get { return true; } }

        public void ProcessRequest(HttpContext context)
        {
            HttpRequest q = context.Request;
            context.Response.ContentType = "text/plain";
            context.Response.Charset = "utf-8";
            try
            {
                switch (q.QueryString["op"])
                {
                    case "FindItems":
                        context.Response.Write(FindItems(q.QueryString["Folder"], q.QueryString.GetValues("Condition")));
                        break;
                    case "CreateFolder":
                        string folder = Catalog.Local(Catalog.Join(q.QueryString["Parent"], q.QueryString["Folder"]), "");
                        if (Directory.Exists(folder)) throw new InvalidOperationException("The item '" + q.QueryString["Folder"] + "' already exists.");
                        Directory.CreateDirectory(folder);
                        break;
                    case "CreateDataSource":
                        XmlDocument ds = new XmlDocument();
                        XmlElement def = ds.CreateElement("DataSourceDefinition");
                        ds.AppendChild(def);
                        foreach (string key in new string[] { "Extension", "ConnectString", "CredentialRetrieval", "Enabled" })
                            def.AppendChild(ds.CreateElement(key)).InnerText = q.QueryString[key] ?? "";
                        ds.Save(NewItem(q.QueryString["Parent"], q.QueryString["DataSource"], ".rds", q.QueryString["Overwrite"]));
                        break;
                    case "CreateReport":
                        byte[] body = new BinaryReader(q.InputStream).ReadBytes(q.ContentLength);
                        new XmlDocument().Load(new MemoryStream(body));   // a report definition is XML
                        File.WriteAllBytes(NewItem(q.QueryString["Parent"], q.QueryString["Report"], ".rdl", q.QueryString["Overwrite"]), body);
                        break;
                    default:
                        throw new InvalidOperationException("Unknown operation.");
                }
            }
            catch (Exception ex)
            {
                context.Response.StatusCode = 500;
                context.Response.Write(ex.Message);
            }
        }

        // The file of a new data source or report: its parent folder must exist, and an existing item
        // is replaced only with Overwrite.
        static string NewItem(string parent, string name, string ext, string overwrite)
        {
            if (!Directory.Exists(Catalog.Local(parent, ""))) throw new InvalidOperationException("The item '" + parent + "' cannot be found.");
            string file = Catalog.Local(Catalog.Join(parent, name), ext);
            if (File.Exists(file) && !"true".Equals(overwrite, StringComparison.OrdinalIgnoreCase))
                throw new InvalidOperationException("The item '" + name + "' already exists.");
            return file;
        }

        // Lines "Type<tab>Path<tab>Name" of the items below folder whose properties (Name) equal the values
        // of all conditions ("Name=value").
        static string FindItems(string folder, string[] conditions)
        {
            StringBuilder found = new StringBuilder();
            string root = Catalog.Local(folder, "");
            if (!Directory.Exists(root)) throw new InvalidOperationException("The item '" + folder + "' cannot be found.");
            foreach (string entry in Directory.GetFileSystemEntries(root, "*", SearchOption.AllDirectories))
            {
                bool isFolder = Directory.Exists(entry);
                string ext = isFolder ? "" : Path.GetExtension(entry);
                if (!isFolder && ext != ".rdl" && ext != ".rds") continue;
                string name = isFolder ? Path.GetFileName(entry) : Path.GetFileNameWithoutExtension(entry);
                bool match = true;
                foreach (string c in conditions ?? new string[0])
                {
                    int eq = c.IndexOf('=');
                    if (eq < 0 || c.Substring(0, eq) != "Name" || !string.Equals(c.Substring(eq + 1), name, StringComparison.OrdinalIgnoreCase)) match = false;
                }
                if (!match) continue;
                string path = "/" + entry.Substring(Catalog.Root.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, '/');
                if (!isFolder) path = path.Substring(0, path.Length - ext.Length);
                found.Append(isFolder ? "Folder" : ext == ".rdl" ? "Report" : "DataSource").Append('\t').Append(path).Append('\t').Append(name).Append('\n');
            }
            return found.ToString();
        }
    }

    // Catalog paths ("/Folder/Item") and their files under App_Data/ReportServer.
    static class Catalog
    {
        // The catalog's root folder "/", made on first use.
        public static string Root
        {
            get { return Directory.CreateDirectory(Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data", "ReportServer")).FullName; }
        }

        public static string Join(string parent, string name)
        {
            return (parent ?? "").TrimEnd('/') + "/" + name;
        }

        // The file of a catalog path with the item's extension; a path with an empty, "." or ".." part or
        // a character a name can't hold is refused.
        public static string Local(string path, string ext)
        {
            string file = Root;
            foreach (string part in (path ?? "").Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (part == "." || part == ".." || part.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || part.Contains("\\"))
                    throw new InvalidOperationException("The path '" + path + "' is not valid.");
                file = Path.Combine(file, part);
            }
            return file + ext;
        }
    }

    public static class PublishedReport
    {
        // Shows the published report at path ("/Folder/Report") with the values of the address, and tells
        // whether there was one.
        public static bool Render(HttpContext context, string path)
        {
            string file;
            try { file = Catalog.Local(path, ".rdl"); }
            catch (InvalidOperationException) { return false; }
            if (path.Trim('/') == "" || !File.Exists(file)) return false;
            XmlDocument rdl = new XmlDocument();
            rdl.Load(file);
            string folder = path.Substring(0, path.TrimEnd('/').LastIndexOf('/'));
            Dictionary<string, string> connections = new Dictionary<string, string>();
            foreach (XmlElement ds in rdl.SelectNodes("//" + AnyNamespaceXPath("DataSource")))
            {
                string reference = Text(ds, "DataSourceReference");
                if (reference == "")
                {
                    connections[ds.GetAttribute("Name")] = Text(ds, "ConnectionProperties/ConnectString");
                    continue;
                }
                XmlDocument rds = new XmlDocument();
                rds.Load(Catalog.Local(reference.StartsWith("/") ? reference : Catalog.Join(folder, reference), ".rds"));
                connections[ds.GetAttribute("Name")] = rds.DocumentElement["ConnectString"].InnerText;
            }
            HttpResponse w = context.Response;
            w.ContentType = "text/html";
            w.Charset = "utf-8";
            w.Write("<html><head><meta charset=\"utf-8\"><title>" + HttpUtility.HtmlEncode(path) + "</title></head><body>");
            w.Write("<h3>" + HttpUtility.HtmlEncode(path) + "</h3>");
            foreach (XmlElement set in rdl.SelectNodes("//" + AnyNamespaceXPath("DataSet")))
            {
                BaseDataProvider db = DbSelector.GetDbClass(connections[Text(set, "Query/DataSourceName")]);
                DataTable t;
                try
                {
                    IDbCommand cmd = db.GetCommand(Text(set, "Query/CommandText"));
                    foreach (XmlElement p in set.SelectNodes(AnyNamespaceXPath("Query/QueryParameters/QueryParameter")))
                    {
                        // Value "=Parameters!userid.Value" reads the report parameter userid from the address
                        string value = Text(p, "Value"), name = p.GetAttribute("Name").TrimStart('@');
                        if (value.StartsWith("=Parameters!")) name = value.Substring(12).Split('.')[0];
                        IDbDataParameter dp = cmd.CreateParameter();
                        dp.ParameterName = p.GetAttribute("Name");
                        dp.Value = context.Request.QueryString[name] ?? "";
                        cmd.Parameters.Add(dp);
                    }
                    DataSet result = new DataSet();
                    db.GetDataAdapter(cmd).Fill(result);
                    t = result.Tables[0];
                }
                finally
                {
                    db.Disconnect();
                    db.Dispose();
                }
                w.Write("<table border=\"1\" cellspacing=\"0\" id=\"" + HttpUtility.HtmlAttributeEncode(set.GetAttribute("Name")) + "\"><tr>");
                XmlNodeList fields = set.SelectNodes(AnyNamespaceXPath("Fields/Field"));
                foreach (XmlElement f in fields) w.Write("<th>" + HttpUtility.HtmlEncode(f.GetAttribute("Name")) + "</th>");
                w.Write("</tr>");
                foreach (DataRow r in t.Rows)
                {
                    w.Write("<tr>");
                    foreach (XmlElement f in fields) w.Write("<td>" + HttpUtility.HtmlEncode(Convert.ToString(r[Text(f, "DataField")])) + "</td>");
                    w.Write("</tr>");
                }
                w.Write("</table>");
            }
            w.Write("</body></html>");
            return true;
        }

        // The text of the element at path ("Query/CommandText") below e, whatever the namespace of the
        // report definition's schema version.
        static string Text(XmlElement e, string path)
        {
            XmlNode n = e.SelectSingleNode(AnyNamespaceXPath(path));
            return n == null ? "" : n.InnerText.Trim();
        }

        static string AnyNamespaceXPath(string path)
        {
            return "*[local-name()='" + path.Replace("/", "']/*[local-name()='") + "']";
        }
    }
}
