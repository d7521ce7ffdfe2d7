// Stand-in for the SAP Crystal Reports runtime for ASP.NET (CrystalDecisions.CrystalReports.Engine,
// CrystalDecisions.Shared, CrystalDecisions.Web), a Windows-only product that can't run here. It has only
// the members that 008_BelnerenWebCrReport (ToolBarCR.vb, iViewer.aspx.vb, iViewerWithCretiria.aspx.vb)
// calls. A .rpt layout can't be read without the engine: ReportDocument.Load only checks that the file is
// there, and the report is the data the page hands it (SetDataSource): its formula fields as the header
// (CrReport_Title as the title), then each table of the DataSet with its column names, a page of rows at a
// time. Export writes the same report to DiskFileName: an HTML table for Excel and Word (both open it),
// a plain text PDF for PortableDocFormat.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Shared
{
    public enum ExportFormatType { NoFormat = 0, CrystalReport = 1, RichText = 2, WordForWindows = 3, Excel = 4, PortableDocFormat = 5 }
    public enum ExportDestinationType { NoDestination = 0, DiskFile = 1 }

    public class ExcelFormatOptions
    {
        public bool ExcelTabHasColumnHeadings = true;
        public bool ExcelUseConstantColumnWidth = true;
    }

    public class DiskFileDestinationOptions
    {
        public string DiskFileName;
    }

    public class ExportOptions
    {
        public ExportFormatType ExportFormatType { get; set; }
        public object FormatOptions { get; set; }
        public ExportDestinationType ExportDestinationType { get; set; }
        public object DestinationOptions { get; set; }
    }
}

namespace CrystalDecisions.CrystalReports.Engine
{
    public class FormulaFieldDefinition
    {
        public string Name { get; internal set; }
        /// <summary>The formula; ToText('v') shows as v.</summary>
        public string Text { get; set; }

        internal string Value
        {
            get
            {
                string t = Text ?? "";
                if (t.StartsWith("ToText('") && t.EndsWith("')"))
                    t = t.Substring(8, t.Length - 10).Replace("''", "'");
                return t;
            }
        }
    }

    public class FormulaFieldDefinitions : List<FormulaFieldDefinition>
    {
        public FormulaFieldDefinition this[string name]
        {
            get
            {
                // A name the report does not define is added here as an empty field and returned,
                // whereas Crystal Reports throws for a formula field name the loaded report lacks.
                FormulaFieldDefinition f = Find(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
                if (f == null)
                {
                    f = new FormulaFieldDefinition { Name = name };
                    Add(f);
                }
                return f;
            }
        }
    }

    public class DataDefinition
    {
        readonly FormulaFieldDefinitions formulaFields = new FormulaFieldDefinitions();
        public FormulaFieldDefinitions FormulaFields { get { return formulaFields; } }
    }

    public class ReportDocument : IDisposable
    {
        readonly DataDefinition dataDefinition = new DataDefinition();
        readonly ExportOptions exportOptions = new ExportOptions();
        DataSet data;

        public string FileName { get; private set; }
        public DataDefinition DataDefinition { get { return dataDefinition; } }
        public ExportOptions ExportOptions { get { return exportOptions; } }

        public void Load(string filename)
        {
            if (!File.Exists(filename))
                throw new FileNotFoundException("Load report failed.", filename);
            FileName = filename;
        }

        public void SetDataSource(DataSet dataSet)
        {
            data = dataSet;
        }

        internal string Title
        {
            get
            {
                FormulaFieldDefinition f = dataDefinition.FormulaFields.Find(x => x.Name == "CrReport_Title");
                return f != null ? f.Value : Path.GetFileNameWithoutExtension(FileName ?? "");
            }
        }

        internal IEnumerable<DataTable> Tables
        {
            get
            {
                if (data != null)
                    foreach (DataTable t in data.Tables) yield return t;
            }
        }

        internal int PageCount(int pageSize)
        {
            int rows = 0;
            foreach (DataTable t in Tables) rows = Math.Max(rows, t.Rows.Count);
            return Math.Max(1, (rows + pageSize - 1) / pageSize);
        }

        /// <summary>Writes the report as HTML: the header, then the rows of page (1-based) or all rows when pageSize is 0.</summary>
        internal void WriteHtml(TextWriter w, int page, int pageSize, bool headings)
        {
            w.Write("<h3>" + HttpUtility.HtmlEncode(Title) + "</h3>");
            foreach (FormulaFieldDefinition f in dataDefinition.FormulaFields)
                if (f.Name != "CrReport_Title")
                    w.Write("<div class=\"crformula\">" + HttpUtility.HtmlEncode(f.Name) + ": " + HttpUtility.HtmlEncode(f.Value) + "</div>");
            foreach (DataTable t in Tables)
            {
                w.Write("<table border=\"1\" cellspacing=\"0\" class=\"crtable\" id=\"" + HttpUtility.HtmlAttributeEncode(t.TableName) + "\">");
                if (headings)
                {
                    w.Write("<tr>");
                    foreach (DataColumn c in t.Columns) w.Write("<th>" + HttpUtility.HtmlEncode(c.ColumnName) + "</th>");
                    w.Write("</tr>");
                }
                int first = pageSize > 0 ? (page - 1) * pageSize : 0;
                int last = pageSize > 0 ? Math.Min(t.Rows.Count, first + pageSize) : t.Rows.Count;
                for (int i = first; i < last; i++)
                {
                    w.Write("<tr>");
                    foreach (object v in t.Rows[i].ItemArray) w.Write("<td>" + HttpUtility.HtmlEncode(Convert.ToString(v)) + "</td>");
                    w.Write("</tr>");
                }
                w.Write("</table>");
            }
        }

        public void Export()
        {
            DiskFileDestinationOptions dest = exportOptions.DestinationOptions as DiskFileDestinationOptions;
            if (exportOptions.ExportDestinationType != ExportDestinationType.DiskFile || dest == null || string.IsNullOrEmpty(dest.DiskFileName))
                throw new InvalidOperationException("Export: no disk file destination.");
            Directory.CreateDirectory(Path.GetDirectoryName(dest.DiskFileName));
            if (exportOptions.ExportFormatType == ExportFormatType.PortableDocFormat)
            {
                WritePdf(dest.DiskFileName);
                return;
            }
            // Every format other than PortableDocFormat, RichText and CrystalReport among them,
            // gets the HTML table in this stub, whereas Crystal Reports writes each format as its
            // own file type.
            ExcelFormatOptions excel = exportOptions.FormatOptions as ExcelFormatOptions;
            using (StreamWriter w = new StreamWriter(dest.DiskFileName, false, new UTF8Encoding(true)))
            {
                w.Write("<html><head><meta charset=\"utf-8\"></head><body>");
                WriteHtml(w, 1, 0, excel == null || excel.ExcelTabHasColumnHeadings);
                w.Write("</body></html>");
            }
        }

        // One text line per formula field and row, 60 lines a page, in the PDF base font.
        void WritePdf(string fileName)
        {
            List<string> lines = new List<string> { Title };
            foreach (FormulaFieldDefinition f in dataDefinition.FormulaFields)
                if (f.Name != "CrReport_Title") lines.Add(f.Name + ": " + f.Value);
            foreach (DataTable t in Tables)
            {
                List<string> cols = new List<string>();
                foreach (DataColumn c in t.Columns) cols.Add(c.ColumnName);
                lines.Add(string.Join(" | ", cols));
                foreach (DataRow r in t.Rows) lines.Add(string.Join(" | ", Array.ConvertAll(r.ItemArray, v => Convert.ToString(v))));
            }
            List<string> objects = new List<string>();
            int pages = (lines.Count + 59) / 60;
            StringBuilder kids = new StringBuilder();
            for (int p = 0; p < pages; p++) kids.Append((4 + p * 2) + " 0 R ");
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objects.Add("<< /Type /Pages /Kids [" + kids + "] /Count " + pages + " >>");
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>");
            for (int p = 0; p < pages; p++)
            {
                StringBuilder s = new StringBuilder("BT /F1 9 Tf 36 806 Td 12 TL\n");
                for (int i = p * 60; i < Math.Min(lines.Count, p * 60 + 60); i++)
                    s.Append("(" + lines[i].Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)") + ") '\n");
                s.Append("ET");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (5 + p * 2) + " 0 R >>");
                objects.Add("<< /Length " + Encoding.GetEncoding(1252).GetByteCount(s.ToString()) + " >>\nstream\n" + s + "\nendstream");
            }
            using (FileStream fs = new FileStream(fileName, FileMode.Create))
            {
                Encoding enc = Encoding.GetEncoding(1252);
                List<long> offsets = new List<long>();
                Action<string> put = x => { byte[] b = enc.GetBytes(x); fs.Write(b, 0, b.Length); };
                put("%PDF-1.4\n");
                for (int i = 0; i < objects.Count; i++)
                {
                    offsets.Add(fs.Position);
                    put((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
                }
                long xref = fs.Position;
                put("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
                foreach (long o in offsets) put(o.ToString("0000000000") + " 00000 n \n");
                put("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            }
        }

        /// <summary>
        /// Frees nothing in this stub, whereas Crystal Reports' ReportDocument releases the loaded
        /// report and its engine resources here.
        /// </summary>
        public void Dispose()
        {
        }
    }
}

namespace CrystalDecisions.Web
{
    public enum PrintMode { Pdf = 0, ActiveX = 1 }

    public class HtmlReportRender
    {
        public class AfterRenderEvent : EventArgs
        {
        }
    }

    public delegate void AfterRenderEventHandler(object source, HtmlReportRender.AfterRenderEvent e);

    /// <summary>Shows the ReportSource a page of rows at a time; the page number is kept in ViewState.</summary>
    public class CrystalReportViewer : WebControl
    {
        public const int PageSize = 50;

        public CrystalReportViewer() : base(HtmlTextWriterTag.Div) { }

        public object ReportSource { get; set; }
        /// <summary>
        /// Stored but never read in this stub: printing is always the browser's window.print of the
        /// page shown, whereas Crystal Reports prints through an exported PDF or an ActiveX control
        /// according to this mode.
        /// </summary>
        public PrintMode PrintMode { get; set; }
        public event AfterRenderEventHandler AfterRender;

        int CurrentPage
        {
            get { return ViewState["CurrentPage"] == null ? 1 : (int)ViewState["CurrentPage"]; }
            set
            {
                CrystalDecisions.CrystalReports.Engine.ReportDocument report = ReportSource as CrystalDecisions.CrystalReports.Engine.ReportDocument;
                if (report != null) value = Math.Min(value, report.PageCount(PageSize));
                ViewState["CurrentPage"] = Math.Max(1, value);
            }
        }

        public void ShowFirstPage() { CurrentPage = 1; }
        public void ShowPreviousPage() { CurrentPage = CurrentPage - 1; }
        public void ShowNextPage() { CurrentPage = CurrentPage + 1; }
        public void ShowLastPage() { CurrentPage = int.MaxValue; }
        public void ShowNthPage(int pageNumber) { CurrentPage = pageNumber; }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            CrystalDecisions.CrystalReports.Engine.ReportDocument report = ReportSource as CrystalDecisions.CrystalReports.Engine.ReportDocument;
            if (report == null) return;
            int pages = report.PageCount(PageSize);
            int page = Math.Min(CurrentPage, pages);
            report.WriteHtml(writer, page, PageSize, true);
            writer.Write("<div class=\"crpage\">" + page + " / " + pages + "</div>");
            // the viewer's own print button ($ctl02$ctl03) prints what it shows
            if (Page != null && Page.Request["__EVENTTARGET"] == UniqueID + "$ctl02$ctl03")
                writer.Write("<script type=\"text/javascript\">window.print();</script>");
            if (AfterRender != null) AfterRender(this, new HtmlReportRender.AfterRenderEvent());
        }
    }
}
