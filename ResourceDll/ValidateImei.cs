/*
 * Writes the given IMEI as the IMEI_WM cookie through ResourceCookie's WinINet import.
 */
using System.Security.Cryptography.X509Certificates;
using System.Security.AccessControl;

namespace ResourceDll
{
    public class ValidateImei
    {
        public static void GetCookie(string imei)
        {
            ResourceCookie.InternetSetCookie("http://mobile.example", "IMEI_WM", "imei=" + imei);
        }
    }
}
