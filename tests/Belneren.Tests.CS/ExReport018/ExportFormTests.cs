using System.IO;
using System.Net;
using Belneren.Tests.EIPFREE;
using NPOI.HSSF.UserModel;
using Xunit;

namespace Belneren.Tests.ExReport018
{
    // The Excel form export /ExReport/ExportForm.aspx (018) on the running site, behind the login: the user
    // form pop0302 fills its template (apexcelseth, imagePreview/APEXCELSET/pop0302.xls) with one sheet per
    // row of apmodelg.qryfilter, each field in the cell that apexcelsetb gives it (userid B2, uname B3,
    // compid B4, "-" when null), and sends the workbook. Several forms (type=multi, gids=g1@g2, keyvals of each)
    // go into one workbook, the template sheets put together one per row (Excel automation, here its stand-in).
    public class ExportFormTests
    {
        static HSSFWorkbook Export(string query)
        {
            var req = (HttpWebRequest)WebRequest.Create(EipFreePortalTests.Site + "/ExReport/ExportForm.aspx?" + query);
            req.CookieContainer = EipFreePortalTests.LoggedIn();
            using (var resp = (HttpWebResponse)req.GetResponse())
            using (var body = new MemoryStream())
            {
                Assert.Equal("application/xls", resp.ContentType);
                resp.GetResponseStream().CopyTo(body);
                body.Position = 0;
                return new HSSFWorkbook(body);
            }
        }

        [Fact]
        public void SingleFormPutsEachFieldOfTheRowInItsCell()
        {
            HSSFWorkbook book = Export("gid=pop0302&userid=admin");
            Assert.Equal(1, book.NumberOfSheets);
            Assert.Equal("1页", book.GetSheetName(0));
            var sheet = book.GetSheetAt(0);
            Assert.Equal("admin", sheet.GetRow(1).GetCell(1).StringCellValue);
            Assert.Equal("User", sheet.GetRow(1).GetCell(0).StringCellValue);
        }

        [Fact]
        public void MultiFormsGiveOneSheetPerRowOfEachForm()
        {
            HSSFWorkbook book = Export("type=multi&gids=pop0302@pop0302&keyvals=userid,admin@userid,adm");
            Assert.Equal(2, book.NumberOfSheets);
            Assert.Equal("第2页", book.GetSheetName(1));
            Assert.Equal("admin", book.GetSheetAt(1).GetRow(1).GetCell(1).StringCellValue);
            Assert.Equal("User form", book.GetSheetAt(1).GetRow(0).GetCell(0).StringCellValue);
        }
    }
}
