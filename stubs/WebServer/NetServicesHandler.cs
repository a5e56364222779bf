// Stand-in for the community web service that PriviZo.SDK.NetServices.ServiceHelper calls
// (sign-in, web albums, pictures, download history). Not part of the product.
//
// Answers POST {BaseUrl}Services/<method> with form fields, from what it stores in memory:
// Login knows no accounts, so every token is "not signed in" (false); GetPicAlbum lists the albums
// made with AddPicAlbum as DataTable XML; AddPic stores the pictures and answers how many;
// AddDownMusicHistory and AddDownNovelHistory record the downloads.
using System;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Web;

namespace Stubs.Web
{
    /// <summary>
    /// Register makes one instance, and every route it adds shares that instance's four tables.
    /// Because each connection is served on its own thread, all reads and writes of the tables take
    /// the one lock. Form fields are parsed from the URL-encoded request body. A new album or
    /// picture gets the table's row count plus one as its id, so the first album added is 1. Login
    /// ignores its request entirely.
    /// </summary>
    public class NetServicesHandler
    {
        private readonly object sync = new object();

        public NetServicesHandler()
        {
            Albums = new DataTable("Albums");
            Albums.Columns.Add("AlbumId", typeof(int));
            Albums.Columns.Add("Name", typeof(string));
            Albums.Columns.Add("Type", typeof(int));
            Albums.Columns.Add("AddTime", typeof(DateTime));
            Pictures = new DataTable("Pictures");
            Pictures.Columns.Add("PicId", typeof(int));
            foreach (string column in new[] { "albumid", "name", "position", "address", "taglist" })
            {
                Pictures.Columns.Add(column, typeof(string));
            }
            MusicHistory = new DataTable("MusicHistory");
            MusicHistory.Columns.Add("title", typeof(string));
            MusicHistory.Columns.Add("singer", typeof(string));
            MusicHistory.Columns.Add("album", typeof(string));
            NovelHistory = new DataTable("NovelHistory");
            NovelHistory.Columns.Add("bookid", typeof(long));
        }

        public DataTable Albums { get; private set; }

        public DataTable Pictures { get; private set; }

        public DataTable MusicHistory { get; private set; }

        public DataTable NovelHistory { get; private set; }

        /// <summary>
        /// Makes a handler and answers the service's paths on the server with it.
        /// </summary>
        public static NetServicesHandler Register(WebServer server)
        {
            NetServicesHandler service = new NetServicesHandler();
            server.Handle("/Services/Login", r => Answer(false));
            server.Handle("/Services/GetPicAlbum", r => service.GetPicAlbum());
            server.Handle("/Services/AddPicAlbum", r => service.AddPicAlbum(Form(r)));
            server.Handle("/Services/AddPic", r => service.AddPic(Form(r)));
            server.Handle("/Services/AddDownMusicHistory", r => service.AddHistory(service.MusicHistory, Form(r)["title"], Form(r)["singer"], Form(r)["album"]));
            server.Handle("/Services/AddDownNovelHistory", r => service.AddHistory(service.NovelHistory, long.Parse(Form(r)["bookid"])));
            return service;
        }

        private static NameValueCollection Form(WebRequestInfo request)
        {
            return HttpUtility.ParseQueryString(request.BodyText);
        }

        private static WebResponseInfo Answer(object value)
        {
            return WebResponseInfo.Text(value is bool ? ((bool)value ? "true" : "false") : value.ToString());
        }

        private WebResponseInfo GetPicAlbum()
        {
            lock (sync)
            {
                StringWriter xml = new StringWriter();
                Albums.WriteXml(xml, XmlWriteMode.WriteSchema);
                return WebResponseInfo.Text(xml.ToString(), "text/xml; charset=utf-8");
            }
        }

        private WebResponseInfo AddPicAlbum(NameValueCollection form)
        {
            string name = (form["name"] ?? string.Empty).Trim();
            int type;
            if (name.Length == 0 || !int.TryParse(form["type"], out type))
            {
                return Answer(false);
            }
            lock (sync)
            {
                Albums.Rows.Add(Albums.Rows.Count + 1, name, type, DateTime.Now);
            }
            return Answer(true);
        }

        private WebResponseInfo AddPic(NameValueCollection form)
        {
            DataTable pictures = new DataTable();
            pictures.ReadXml(new StringReader(form["pictures"]));
            int count = 0;
            lock (sync)
            {
                foreach (DataRow row in pictures.Rows)
                {
                    int albumId;
                    // A picture goes only into an album that exists.
                    if (int.TryParse(row["albumid"].ToString(), out albumId) && Albums.Select("AlbumId = " + albumId).Length > 0)
                    {
                        Pictures.Rows.Add(Pictures.Rows.Count + 1, row["albumid"], row["name"], row["position"], row["address"], row["taglist"]);
                        count++;
                    }
                }
            }
            return Answer(count);
        }

        private WebResponseInfo AddHistory(DataTable history, params object[] values)
        {
            lock (sync)
            {
                history.Rows.Add(values);
            }
            return Answer(true);
        }
    }
}
