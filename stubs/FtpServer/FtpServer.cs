// Stand-in for the photo FTP server that the album upload (PriviZo.SDK.NetServices.FtpHelper)
// sends pictures to. Not part of the product.
//
// A small FTP server on 127.0.0.1: one user name and password, passive mode, files stored under
// a root folder. Commands: USER PASS SYST FEAT OPTS TYPE NOOP PWD CWD CDUP MKD PASV STOR RETR
// SIZE NLST LIST DELE QUIT.
//
// Run: mono FtpServer.exe <root> <port> <user> <password>   (port 0 picks a free one; printed)
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Stubs.Ftp
{
    public class FtpServer
    {
        private readonly string root;
        private readonly string user;
        private readonly string password;
        private TcpListener listener;

        public FtpServer(string root, string user, string password)
        {
            this.root = Path.GetFullPath(root);
            this.user = user;
            this.password = password;
            Directory.CreateDirectory(this.root);
        }

        public int Port { get; private set; }

        public string Root
        {
            get { return root; }
        }

        public void Start(int port)
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(Accept) { IsBackground = true }.Start();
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
                new Thread(() => new Session(this, client).Run()) { IsBackground = true }.Start();
            }
        }

        /// <summary>
        /// One control connection.
        /// </summary>
        private class Session
        {
            private readonly FtpServer server;
            private readonly TcpClient client;
            private StreamReader reader;
            private StreamWriter writer;
            private string userName;
            private bool loggedIn;
            private string cwd = "/";
            private TcpListener passive;

            public Session(FtpServer server, TcpClient client)
            {
                this.server = server;
                this.client = client;
            }

            public void Run()
            {
                using (client)
                {
                    NetworkStream stream = client.GetStream();
                    reader = new StreamReader(stream, Encoding.UTF8);
                    writer = new StreamWriter(stream, new UTF8Encoding(false)) { NewLine = "\r\n", AutoFlush = true };
                    try
                    {
                        Reply(220, "FTP stand-in ready");
                        string line;
                        while ((line = reader.ReadLine()) != null)
                        {
                            int space = line.IndexOf(' ');
                            string command = (space < 0 ? line : line.Substring(0, space)).ToUpperInvariant();
                            string argument = space < 0 ? string.Empty : line.Substring(space + 1);
                            if (!Handle(command, argument))
                            {
                                break;
                            }
                        }
                    }
                    catch (IOException)
                    {
                    }
                    finally
                    {
                        if (passive != null)
                        {
                            passive.Stop();
                        }
                    }
                }
            }

            private void Reply(int code, string text)
            {
                writer.WriteLine(code + " " + text);
            }

            private bool Handle(string command, string argument)
            {
                switch (command)
                {
                    case "USER":
                        userName = argument;
                        Reply(331, "Password required");
                        return true;
                    case "PASS":
                        loggedIn = userName == server.user && argument == server.password;
                        Reply(loggedIn ? 230 : 530, loggedIn ? "Logged in" : "Login incorrect");
                        return true;
                    case "QUIT":
                        Reply(221, "Bye");
                        return false;
                    case "SYST":
                        Reply(215, "UNIX Type: L8");
                        return true;
                    case "FEAT":
                        Reply(211, "No features");
                        return true;
                    case "NOOP":
                    case "OPTS":
                    // TYPE is acknowledged but ignored: every transfer copies bytes unchanged,
                    // whereas an RFC 959 server converts line endings under TYPE A.
                    case "TYPE":
                        Reply(200, "OK");
                        return true;
                }
                if (!loggedIn)
                {
                    Reply(530, "Not logged in");
                    return true;
                }
                string local = Local(argument);
                switch (command)
                {
                    case "PWD":
                        Reply(257, "\"" + cwd + "\" is the current directory");
                        break;
                    case "CWD":
                    case "CDUP":
                        string target = command == "CDUP" ? Combine(cwd, "..") : Combine(cwd, argument);
                        if (Directory.Exists(LocalOf(target)))
                        {
                            cwd = target;
                            Reply(250, "Directory changed");
                        }
                        else
                        {
                            Reply(550, "No such directory");
                        }
                        break;
                    case "MKD":
                        if (Directory.Exists(local) || File.Exists(local))
                        {
                            Reply(550, "Already exists");
                        }
                        else
                        {
                            Directory.CreateDirectory(local);
                            Reply(257, "\"" + Combine(cwd, argument) + "\" created");
                        }
                        break;
                    case "DELE":
                        if (File.Exists(local))
                        {
                            File.Delete(local);
                            Reply(250, "Deleted");
                        }
                        else
                        {
                            Reply(550, "No such file");
                        }
                        break;
                    case "SIZE":
                        if (File.Exists(local))
                        {
                            Reply(213, new FileInfo(local).Length.ToString());
                        }
                        else
                        {
                            Reply(550, "No such file");
                        }
                        break;
                    case "PASV":
                        if (passive != null)
                        {
                            passive.Stop();
                        }
                        passive = new TcpListener(IPAddress.Loopback, 0);
                        passive.Start();
                        int port = ((IPEndPoint)passive.LocalEndpoint).Port;
                        // The reply always names 127,0,0,1, and the data listener accepts only
                        // loopback connections, unlike a server reachable from other hosts; port
                        // 50000 is sent as 195,80.
                        Reply(227, "Entering Passive Mode (127,0,0,1," + (port / 256) + "," + (port % 256) + ")");
                        break;
                    case "STOR":
                        Transfer(stream =>
                        {
                            Directory.CreateDirectory(Path.GetDirectoryName(local));
                            using (FileStream file = File.Create(local))
                            {
                                stream.CopyTo(file);
                            }
                        });
                        break;
                    case "RETR":
                        if (!File.Exists(local))
                        {
                            Reply(550, "No such file");
                            break;
                        }
                        Transfer(stream =>
                        {
                            using (FileStream file = File.OpenRead(local))
                            {
                                file.CopyTo(stream);
                            }
                        });
                        break;
                    case "NLST":
                    // LIST sends bare names, the same as NLST, rather than the long per-entry
                    // lines most FTP servers send. An argument starting with '-' is taken as
                    // options and lists the current directory.
                    case "LIST":
                        string folder = argument.StartsWith("-") ? Local(string.Empty) : local;
                        Transfer(stream =>
                        {
                            StringBuilder list = new StringBuilder();
                            if (Directory.Exists(folder))
                            {
                                foreach (string entry in Directory.GetFileSystemEntries(folder))
                                {
                                    list.Append(Path.GetFileName(entry)).Append("\r\n");
                                }
                            }
                            byte[] bytes = Encoding.UTF8.GetBytes(list.ToString());
                            stream.Write(bytes, 0, bytes.Length);
                        });
                        break;
                    default:
                        Reply(502, "Command not implemented");
                        break;
                }
                return true;
            }

            /// <summary>
            /// Runs a transfer over the passive data connection.
            /// </summary>
            private void Transfer(Action<Stream> action)
            {
                if (passive == null)
                {
                    Reply(425, "Use PASV first");
                    return;
                }
                Reply(150, "Opening data connection");
                using (TcpClient data = passive.AcceptTcpClient())
                using (NetworkStream stream = data.GetStream())
                {
                    action(stream);
                }
                passive.Stop();
                passive = null;
                Reply(226, "Transfer complete");
            }

            /// <summary>
            /// Joins an FTP path to the current one and resolves . and ..; never above /.
            /// </summary>
            private static string Combine(string current, string path)
            {
                string full = path.StartsWith("/") ? path : current.TrimEnd('/') + "/" + path;
                System.Collections.Generic.List<string> parts = new System.Collections.Generic.List<string>();
                foreach (string part in full.Split('/'))
                {
                    if (part == "..")
                    {
                        if (parts.Count > 0)
                        {
                            parts.RemoveAt(parts.Count - 1);
                        }
                    }
                    else if (part.Length > 0 && part != ".")
                    {
                        parts.Add(part);
                    }
                }
                return "/" + string.Join("/", parts.ToArray());
            }

            /// <summary>
            /// The file under the root folder for a path relative to the current directory.
            /// </summary>
            private string Local(string path)
            {
                return LocalOf(Combine(cwd, path));
            }

            private string LocalOf(string ftpPath)
            {
                return Path.Combine(server.root, ftpPath.TrimStart('/'));
            }
        }

        public static void Main(string[] args)
        {
            FtpServer server = new FtpServer(args.Length > 0 ? args[0] : ".", args.Length > 2 ? args[2] : "ftp", args.Length > 3 ? args[3] : "ftp");
            server.Start(args.Length > 1 ? int.Parse(args[1]) : 0);
            Console.WriteLine("FTP stand-in on port " + server.Port);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
