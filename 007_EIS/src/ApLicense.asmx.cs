/*
 * Reports whether this server's MAC address, as returned by SystemSettings.GetMACAddress, equals
 * the text stored in EIS/license.lix under the application's physical root, and returns false if
 * reading either value throws.
 */
using System;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.Services;
using System.Net.NetworkInformation;
namespace EIS
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.ComponentModel.ToolboxItem(false)]
    public class ApLicense : System.Web.Services.WebService
    {
        [WebMethod]
        public bool ValidateLicense()
        {
            try
            {
                string strPath = HttpContext.Current.Request.PhysicalApplicationPath;
                strPath += "EIS/license.lix";
                string mac = "";
                mac = System.IO.File.ReadAllText(strPath, Encoding.Default);

                string myMac = Belneren.Web.Utility.SystemSettings.GetMACAddress();
                // The comparison is exact and case-sensitive, so any extra character in the file,
                // such as a trailing newline, makes the check return false.
                return (myMac == mac);
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
