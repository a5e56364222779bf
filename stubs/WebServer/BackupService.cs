// Stand-in for the web backup service (ResBackupService, part 011) on the web stand-in. Not part of
// the product.
//
// The service keeps one folder per phone under <root>/<host>/service/backup/<imei>/: the folder is
// the phone's account on the service (a phone whose folder is missing may not back up), and
// backup.zip in it is the phone's last backup, which the stand-in serves as a plain file at
// http://<host>/service/backup/<imei>/backup.zip.
//   POST /service/ResBackupService.asmx   the SOAP 1.1 calls, answered from that folder:
//     ExistCanBackup(imei)        true when the phone has an account
//     ExistNeedBackup(imei)       1 when the phone has an account but no backup yet, else 0
//     ExistSuccessBackup(path)    the time the backup <imei>/backup.zip was stored, or "" when
//                                 there is none
//   POST /service/Upload.aspx?file=<imei>/backup.zip   stores the request body there (only for
//                                 a phone with an account)
using System;
using System.Globalization;
using System.IO;
using System.Security;
using System.Text;
using System.Xml;

namespace Stubs.Web
{
    public static class BackupService
    {
        public const string ServicePath = "/service/ResBackupService.asmx";
        public const string UploadPath = "/service/Upload.aspx";
        private const string Namespace = "http://mobile-backup.example/service";

        /// <summary>Answers the service's SOAP calls and uploads on this server.</summary>
        public static void Register(WebServer server)
        {
            server.Handle(ServicePath, request => Soap(server, request));
            server.Handle(UploadPath, request => Upload(server, request));
        }

        /// <summary>The folder that holds the phones' folders for the host the request named.</summary>
        public static string Store(WebServer server, string host)
        {
            return Path.Combine(server.Root, host == "127.0.0.1" ? "localhost" : host, "service", "backup");
        }

        private static WebResponseInfo Soap(WebServer server, WebRequestInfo request)
        {
            XmlDocument doc = new XmlDocument();
            try
            {
                doc.LoadXml(request.BodyText);
            }
            catch (XmlException)
            {
                return new WebResponseInfo { Status = 400, Body = Encoding.UTF8.GetBytes("Bad request") };
            }
            XmlNodeList bodies = doc.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/");
            XmlElement call = bodies.Count > 0 ? bodies[0].FirstChild as XmlElement : null;
            if (call == null)
            {
                return new WebResponseInfo { Status = 400, Body = Encoding.UTF8.GetBytes("Bad request") };
            }
            string argument = call.FirstChild == null ? string.Empty : call.FirstChild.InnerText;
            string store = Store(server, request.Host);
            string result;
            switch (call.LocalName)
            {
                case "ExistCanBackup":
                    result = HasAccount(store, argument) ? "true" : "false";
                    break;
                case "ExistNeedBackup":
                    result = HasAccount(store, argument) && !File.Exists(Path.Combine(store, argument, "backup.zip")) ? "1" : "0";
                    break;
                case "ExistSuccessBackup":
                    string file = Local(store, argument);
                    result = file != null && File.Exists(file) ? File.GetLastWriteTime(file).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) : string.Empty;
                    break;
                default:
                    return new WebResponseInfo { Status = 500, Body = Encoding.UTF8.GetBytes("No method " + call.LocalName) };
            }
            string xml = "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
                "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">" +
                "<soap:Body><" + call.LocalName + "Response xmlns=\"" + Namespace + "\"><" + call.LocalName + "Result>" + SecurityElement.Escape(result) +
                "</" + call.LocalName + "Result></" + call.LocalName + "Response></soap:Body></soap:Envelope>";
            return WebResponseInfo.Text(xml, "text/xml; charset=utf-8");
        }

        private static WebResponseInfo Upload(WebServer server, WebRequestInfo request)
        {
            string store = Store(server, request.Host);
            string name = request.Query["file"] ?? string.Empty;
            string file = Local(store, name);
            if (request.Method != "POST" || file == null || !HasAccount(store, name.Split('/')[0]))
            {
                return new WebResponseInfo { Status = 403, Body = Encoding.UTF8.GetBytes("Forbidden") };
            }
            File.WriteAllBytes(file, request.Body);
            return WebResponseInfo.Text("OK");
        }

        private static bool HasAccount(string store, string imei)
        {
            return imei.Length > 0 && imei.IndexOfAny(new[] { '/', '\\', '.' }) < 0 && Directory.Exists(Path.Combine(store, imei));
        }

        /// <summary>The file for a path such as "imei/backup.zip" in the store; null for any other form.</summary>
        private static string Local(string store, string path)
        {
            string[] parts = path.Split('/');
            if (parts.Length != 2 || parts[0].Length == 0 || parts[1].Length == 0 || path.Contains("..") || path.Contains("\\"))
            {
                return null;
            }
            return Path.Combine(store, parts[0], parts[1]);
        }
    }
}
