// Stand-in for Microsoft Excel's COM automation (Microsoft.Office.Interop.Excel, which needs an installed
// Excel on Windows). It has only the members that 018_ExReport ExportForm.CreateTemplateExcel calls: open
// .xls workbooks, copy a worksheet after another one (also into another workbook), delete a worksheet,
// save and close. The work is done on the files with NPOI's HSSF (.xls) classes.
using System;
using System.IO;
using NPOI.HSSF.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    public class _Application
    {
        readonly Workbooks workbooks = new Workbooks();
        public Workbooks Workbooks { get { return workbooks; } }
        public void Quit() { }
    }

    public class Application : _Application
    {
    }

    public class Workbooks
    {
        public Workbook Open(string Filename, object UpdateLinks, object ReadOnly, object Format, object Password,
            object WriteResPassword, object IgnoreReadOnlyRecommended, object Origin, object Delimiter, object Editable,
            object Notify, object Converter, object AddToMru, object Local, object CorruptLoad)
        {
            using (FileStream fs = new FileStream(Filename, FileMode.Open, FileAccess.Read))
                return new Workbook(Filename, new HSSFWorkbook(fs));
        }
    }

    public class Workbook
    {
        internal readonly string FileName;
        internal readonly HSSFWorkbook Book;
        readonly Sheets sheets;

        internal Workbook(string fileName, HSSFWorkbook book)
        {
            FileName = fileName;
            Book = book;
            sheets = new Sheets(this);
        }

        public Sheets Sheets { get { return sheets; } }

        public void Save()
        {
            using (FileStream fs = new FileStream(FileName, FileMode.Create))
                Book.Write(fs);
        }

        /// <summary>Nothing stays open (Open reads the whole file); changes are kept only by Save.</summary>
        public void Close(object SaveChanges, object Filename, object RouteWorkbook) { }
    }

    public class Sheets
    {
        readonly Workbook workbook;
        internal Sheets(Workbook workbook) { this.workbook = workbook; }

        /// <summary>Index is 1-based, as in Excel.</summary>
        public object this[object Index]
        {
            get { return new Worksheet(workbook, (HSSFSheet)workbook.Book.GetSheetAt(Convert.ToInt32(Index) - 1)); }
        }
    }

    public class Worksheet
    {
        readonly Workbook workbook;
        readonly HSSFSheet sheet;

        internal Worksheet(Workbook workbook, HSSFSheet sheet)
        {
            this.workbook = workbook;
            this.sheet = sheet;
        }

        /// <summary>Copies this sheet before Before or after After (a Worksheet of any open workbook).</summary>
        public void Copy(object Before, object After)
        {
            Worksheet target = (After as Worksheet) ?? (Before as Worksheet);
            if (target == null) throw new ArgumentException("Copy: Before or After must be a worksheet.");
            HSSFWorkbook book = target.workbook.Book;
            string name = sheet.SheetName;
            for (int n = 2; book.GetSheetIndex(name) >= 0; n++) name = sheet.SheetName + " (" + n + ")";
            sheet.CopyTo(book, name, true, true);
            int at = book.GetSheetIndex(target.sheet.SheetName) + (After is Worksheet ? 1 : 0);
            book.SetSheetOrder(name, at);
        }

        public void Delete()
        {
            workbook.Book.RemoveSheetAt(workbook.Book.GetSheetIndex(sheet.SheetName));
        }
    }
}
