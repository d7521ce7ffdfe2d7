using System.IO;
using System.Net;
using Belneren.Tests.S1;
using NPOI.HSSF.UserModel;
using Xunit;

namespace Belneren.Tests.ExReport018
{
    // The Excel form export /ExReport/ExportForm.aspx (018) on the running site, behind the login: the user
    // form pop0302 fills its template (apexcelseth, imagePreview/APEXCELSET/pop0302.xls) with one sheet per
    // row of apmodelg.qryfilter, each field in the cell that apexcelsetb gives it (userid B2, uname B3,
    // compid B4, "-" when null), and sends the workbook.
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
    }
}
