// Stand-in for the remote activation web service ActivateModular
// (http://www.activation.example/activate/activatemodular.asmx, SOAP namespace
// http://service.example/engine/activatemodular), which can't be had here. It answers the SOAP 1.1
// calls that the clients make (013 ActivateService.ActivateModular.Activate, 019
// ActivateX.ActivateModular.Activate / ActivateRuntime / ActivateCancel) and ALWAYS refuses:
// every answer is a ModularLicense with IsLicensed=false and no LicenseData.
// Usage: mono ActivationService.exe [prefix]   (default prefix http://127.0.0.1:8091/)
using System;
using System.IO;
using System.Net;
using System.Text;

namespace ActivationService
{
    public static class Program
    {
        const string Ns = "http://service.example/engine/activatemodular";

        public static void Main(string[] args)
        {
            string prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:8091/";
            var listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            Console.WriteLine("activation service stand-in (always refuses) on " + prefix);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                try { Answer(context); }
                catch (Exception ex) { Console.Error.WriteLine(ex.Message); }
            }
        }

        // The operation is the last part of the SOAPAction header, e.g. "http://service.example/engine/activatemodular/Activate".
        static void Answer(HttpListenerContext context)
        {
            using (var reader = new StreamReader(context.Request.InputStream)) reader.ReadToEnd();
            string action = (context.Request.Headers["SOAPAction"] ?? "").Trim('"');
            string operation = action.Substring(action.LastIndexOf('/') + 1);
            byte[] body;
            if (operation == "Activate" || operation == "ActivateRuntime" || operation == "ActivateCancel")
            {
                string message = operation == "ActivateCancel" ? "停用被拒绝！" : "激活被拒绝！";
                body = Encoding.UTF8.GetBytes(
                    "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
                    "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" +
                    "<" + operation + "Response xmlns=\"" + Ns + "\"><" + operation + "Result>" +
                    "<Message>" + message + "</Message><LicenseData /><IsLicensed>false</IsLicensed>" +
                    "</" + operation + "Result></" + operation + "Response>" +
                    "</soap:Body></soap:Envelope>");
                context.Response.StatusCode = 200;
            }
            else
            {
                body = Encoding.UTF8.GetBytes(
                    "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
                    "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body><soap:Fault>" +
                    "<faultcode>soap:Client</faultcode><faultstring>Unknown SOAPAction: " + WebUtility.HtmlEncode(action) + "</faultstring>" +
                    "</soap:Fault></soap:Body></soap:Envelope>");
                context.Response.StatusCode = 500;
            }
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }
    }
}
