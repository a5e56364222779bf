// Stand-in for the web servers that the program talks to (portal, store, stats, backup service,
// update server, music pages). Not part of the product.
//
// It serves the files under its root folder, one subfolder per host name:
// http://portal.example/a/b.txt is <root>/portal.example/a/b.txt, and a request to the server's
// own address (127.0.0.1 or localhost) uses <root>/localhost. Handlers registered for a path
// compute the few dynamic answers from the request. Hard-coded hosts reach it through the
// standard http_proxy setting pointed at this server; configurable URLs point at it directly.
//
// Run: mono WebServer.exe <root> <port>    (port 0 picks a free one; the port is printed)
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web;

namespace Stubs.Web
{
    /// <summary>
    /// The server listens on the loopback address only. A background thread accepts connections and
    /// serves each one on its own thread, one request per connection, and each answer carries
    /// Connection: close. Read takes the header bytes up to the blank line, then Content-Length
    /// body bytes. Answer uses the handler registered for the exact path, matched
    /// case-insensitively, and otherwise the file under the root's folder for that host, with
    /// index.html standing in for a folder. Write sends the status line with the reason OK only for
    /// status 200 and leaves out the body for HEAD. Main registers every handler before Start.
    /// </summary>
    public class WebRequestInfo
    {
        public string Method;
        public string Host;
        public string Path;
        public NameValueCollection Query;
        public NameValueCollection Headers = new NameValueCollection(StringComparer.OrdinalIgnoreCase);
        public byte[] Body = new byte[0];

        public string BodyText
        {
            get { return Encoding.UTF8.GetString(Body); }
        }
    }

    public class WebResponseInfo
    {
        public int Status = 200;
        public string ContentType = "text/html; charset=utf-8";
        public byte[] Body = new byte[0];

        public static WebResponseInfo Text(string text, string contentType = "text/plain; charset=utf-8")
        {
            return new WebResponseInfo { ContentType = contentType, Body = Encoding.UTF8.GetBytes(text) };
        }
    }

    public class WebServer
    {
        private readonly string root;
        private readonly Dictionary<string, Func<WebRequestInfo, WebResponseInfo>> handlers = new Dictionary<string, Func<WebRequestInfo, WebResponseInfo>>(StringComparer.OrdinalIgnoreCase);
        private TcpListener listener;

        public WebServer(string root)
        {
            this.root = root;
        }

        public int Port { get; private set; }

        public string Root
        {
            get { return root; }
        }

        /// <summary>
        /// Answers requests for this path (on any host) with the handler instead of a file.
        /// </summary>
        public void Handle(string path, Func<WebRequestInfo, WebResponseInfo> handler)
        {
            handlers[path] = handler;
        }

        public void Start(int port)
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            Thread accept = new Thread(Accept) { IsBackground = true };
            accept.Start();
        }

        public void Stop()
        {
            listener.Stop();
        }

        private void Accept()
        {
            while (true)
            {
                TcpClient client;
                try
                {
                    client = listener.AcceptTcpClient();
                }
                catch (SocketException)
                {
                    return;
                }
                catch (ObjectDisposedException)
                {
                    return;
                }
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                try
                {
                    WebRequestInfo request = Read(stream);
                    if (request == null)
                    {
                        return;
                    }
                    Write(stream, request.Method, Answer(request));
                }
                catch (IOException)
                {
                }
            }
        }

        public WebResponseInfo Answer(WebRequestInfo request)
        {
            Func<WebRequestInfo, WebResponseInfo> handler;
            if (handlers.TryGetValue(request.Path, out handler))
            {
                return handler(request);
            }
            string host = request.Host == "127.0.0.1" ? "localhost" : request.Host;
            string file = System.IO.Path.Combine(root, host, Uri.UnescapeDataString(request.Path).TrimStart('/'));
            if (Directory.Exists(file))
            {
                file = System.IO.Path.Combine(file, "index.html");
            }
            if (!File.Exists(file))
            {
                return new WebResponseInfo { Status = 404, Body = Encoding.UTF8.GetBytes("Not found") };
            }
            return new WebResponseInfo { ContentType = MimeMapping.GetMimeMapping(file), Body = File.ReadAllBytes(file) };
        }

        private static WebRequestInfo Read(Stream stream)
        {
            List<byte> head = new List<byte>();
            while (head.Count < 4 || head[head.Count - 4] != '\r' || head[head.Count - 3] != '\n' || head[head.Count - 2] != '\r' || head[head.Count - 1] != '\n')
            {
                int b = stream.ReadByte();
                if (b < 0)
                {
                    return null;
                }
                head.Add((byte)b);
            }
            string[] lines = Encoding.ASCII.GetString(head.ToArray()).Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
            string[] first = lines[0].Split(' ');
            WebRequestInfo request = new WebRequestInfo { Method = first[0] };
            for (int i = 1; i < lines.Length; i++)
            {
                int colon = lines[i].IndexOf(':');
                request.Headers[lines[i].Substring(0, colon).Trim()] = lines[i].Substring(colon + 1).Trim();
            }
            // A proxied request names the whole URL; a direct one names the path and the Host header the host.
            Uri url = first[1].StartsWith("http://", StringComparison.OrdinalIgnoreCase) ? new Uri(first[1]) : new Uri("http://" + request.Headers["Host"] + first[1]);
            request.Host = url.Host;
            request.Path = url.AbsolutePath;
            request.Query = HttpUtility.ParseQueryString(url.Query);
            int length;
            if (int.TryParse(request.Headers["Content-Length"], out length) && length > 0)
            {
                request.Body = new byte[length];
                int read = 0;
                while (read < length)
                {
                    int n = stream.Read(request.Body, read, length - read);
                    if (n <= 0)
                    {
                        break;
                    }
                    read += n;
                }
            }
            return request;
        }

        private static void Write(Stream stream, string method, WebResponseInfo response)
        {
            string head = "HTTP/1.1 " + response.Status + " " + (response.Status == 200 ? "OK" : "Error") + "\r\n" +
                "Content-Type: " + response.ContentType + "\r\n" +
                "Content-Length: " + response.Body.Length + "\r\n" +
                "Connection: close\r\n\r\n";
            byte[] bytes = Encoding.ASCII.GetBytes(head);
            stream.Write(bytes, 0, bytes.Length);
            if (method != "HEAD")
            {
                stream.Write(response.Body, 0, response.Body.Length);
            }
            stream.Flush();
        }

        public static void Main(string[] args)
        {
            WebServer server = new WebServer(args.Length > 0 ? args[0] : ".");
            BackupService.Register(server);
            NetServicesHandler.Register(server);
            server.Start(args.Length > 1 ? int.Parse(args[1]) : 0);
            Console.WriteLine("Web stand-in on port " + server.Port);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
