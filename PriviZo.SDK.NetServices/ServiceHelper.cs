/*
 * Wraps a few web service methods. Each public method passes name/value pairs to Call, which
 * form-encodes them and posts them to the BaseUrl read from the settings. The method then turns
 * the text reply into a bool, an int or a DataTable. Network and address errors become an empty
 * reply, which the callers map to false, 0 or null.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;

namespace PriviZo.SDK.NetServices
{
    /// <summary>
    /// 社区网站服务：登录、网络相册与照片、下载记录。每个方法向 {BaseUrl}Services/{方法名} 以表单
    /// POST 参数（UTF-8），回答是文本：数字、true/false，或带架构的 DataTable XML。
    /// </summary>
    public class ServiceHelper
    {
        /// <summary>
        /// 用网站命令带来的令牌登录；令牌有效时返回 true
        /// </summary>
        public bool Login(string token)
        {
            // The reply must be exactly "true" in lower case; an empty reply from a failed call
            // gives false.
            return Call("Login", "s", token) == "true";
        }

        /// <summary>
        /// 网络相册列表：列 AlbumId、Name、Type、AddTime；取不到时返回 null
        /// </summary>
        public DataTable GetPicAlbum()
        {
            string xml = Call("GetPicAlbum");
            if (string.IsNullOrEmpty(xml))
            {
                return null;
            }
            DataTable table = new DataTable();
            // The reply must carry its schema, since the new table has no columns. Malformed XML
            // throws out of this method.
            table.ReadXml(new StringReader(xml));
            return table;
        }

        /// <summary>
        /// 新建网络相册
        /// </summary>
        public bool AddPicAlbum(string name, int type)
        {
            return Call("AddPicAlbum", "name", name, "type", type.ToString(CultureInfo.InvariantCulture)) == "true";
        }

        /// <summary>
        /// 登记已上传到 FTP 的照片（PhotoInfoTable：albumid、name、position、address、taglist），
        /// 返回登记的张数
        /// </summary>
        public int AddPic(DataTable pictures)
        {
            StringWriter xml = new StringWriter();
            pictures.WriteXml(xml, XmlWriteMode.WriteSchema);
            int count;
            // A non-numeric or empty reply leaves count at 0.
            int.TryParse(Call("AddPic", "pictures", xml.ToString()), out count);
            return count;
        }

        /// <summary>
        /// 记录下载的歌曲
        /// </summary>
        public bool AddDownMusicHistory(string title, string singer, string album)
        {
            return Call("AddDownMusicHistory", "title", title, "singer", singer, "album", album) == "true";
        }

        /// <summary>
        /// 记录下载的电子书
        /// </summary>
        public bool AddDownNovelHistory(long bookId)
        {
            return Call("AddDownNovelHistory", "bookid", bookId.ToString(CultureInfo.InvariantCulture)) == "true";
        }

        /// <summary>
        /// 调用服务方法，参数为名称、值交替；网络或服务出错时返回空字符串
        /// </summary>
        private static string Call(string method, params string[] parameters)
        {
            try
            {
                StringBuilder body = new StringBuilder();
                // Stepping by two takes name/value pairs, and a trailing name without a value is
                // dropped. For (name, My album, type, 1) the body is name=My%20album&type=1.
                for (int i = 0; i + 1 < parameters.Length; i += 2)
                {
                    if (body.Length > 0)
                    {
                        body.Append('&');
                    }
                    body.Append(parameters[i]).Append('=').Append(Uri.EscapeDataString(parameters[i + 1] ?? string.Empty));
                }
                using (WebClient client = new WebClient())
                {
                    client.Encoding = Encoding.UTF8;
                    client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";
                    return client.UploadString(NetUtility.GetQueryValue("BaseUrl") + "Services/" + method, body.ToString());
                }
            }
            catch (WebException)
            {
                // Only WebException and UriFormatException give an empty reply; other exceptions
                // reach the caller.
                return string.Empty;
            }
            catch (UriFormatException)
            {
                return string.Empty;
            }
        }
    }
}
