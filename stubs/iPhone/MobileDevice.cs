// Stand-in for iTunes' MobileDevice library (iTunesMobileDevice.dll of Apple Mobile Device
// Support). Not part of the product: part 002's iPhone class calls these functions where on
// Windows it calls the library's exports (device notifications, the device session and the AFC
// file service). ContactSyncGuide.csproj compiles this file in.
//
// The iPhone is the folder named by the environment variable PCSUITE_IPHONE; unset, or a folder
// that does not exist, means no iPhone is connected. The folder is the iPhone's file system: "/"
// is the folder itself, so /System/Library/CoreServices/SystemVersion.plist is
// <folder>/System/Library/CoreServices/SystemVersion.plist. Service com.apple.afc2 serves the
// whole file system, com.apple.afc only /private/var/mobile/Media.
// sample/ is a sample iPhone (iPhone OS 3.1.3 with a small address book); AddressBook.sql and
// AddressBookImages.sql beside this file make its two databases.
//
// Each subscriber looks at the folder every half second, the first time a second after
// subscribing: a folder that appears is reported as Connected, one that goes as Disconnected.
// Native code lets no managed exception through, so a callback that throws gets the same report
// again at the next look.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace ContactSyncGuide
{
    internal static class MobileDevice
    {
        private const int Failed = 1;
        private const int ObjectNotFound = 8;

        private static readonly Dictionary<IntPtr, object> handles = new Dictionary<IntPtr, object>();
        private static int lastHandle;

        /// <summary>
        /// Reports to callback, on a thread of its own, each iPhone that comes or goes, the one
        /// already attached included.
        /// </summary>
        public static int AMDeviceNotificationSubscribe(DeviceNotificationCallback callback, uint unused0, uint unused1, uint unused2, out IntPtr notification)
        {
            IntPtr device = IntPtr.Zero;
            Timer timer = null;
            timer = new Timer(delegate
            {
                string folder = DeviceFolder();
                AMDeviceNotificationCallbackInfo info = new AMDeviceNotificationCallbackInfo();
                if (folder != null && device == IntPtr.Zero)
                {
                    info.dev_ptr = NewHandle(folder);
                    info.msg = NotificationMessage.Connected;
                }
                else if (folder == null && device != IntPtr.Zero)
                {
                    info.dev_ptr = device;
                    info.msg = NotificationMessage.Disconnected;
                }
                if (info.dev_ptr != IntPtr.Zero)
                {
                    try
                    {
                        callback(ref info);
                        device = info.msg == NotificationMessage.Connected ? info.dev_ptr : IntPtr.Zero;
                    }
                    catch (Exception)
                    {
                    }
                }
                timer.Change(500, Timeout.Infinite);
            });
            notification = NewHandle(timer);
            timer.Change(1000, Timeout.Infinite);
            return 0;
        }

        public static int AMDeviceConnect(IntPtr device)
        {
            string folder = Get<string>(device);
            return folder != null && Directory.Exists(folder) ? 0 : Failed;
        }

        public static int AMDeviceStartSession(IntPtr device)
        {
            return AMDeviceConnect(device);
        }

        /// <summary>
        /// Starts an AFC service: handle is its socket, which AFCConnectionOpen takes.
        /// </summary>
        public static int AMDeviceStartService(IntPtr device, string serviceName, out IntPtr handle, IntPtr unknown)
        {
            handle = IntPtr.Zero;
            string folder = Get<string>(device);
            if (folder == null || !Directory.Exists(folder))
            {
                return Failed;
            }
            if (serviceName == "com.apple.afc")
            {
                folder = Path.Combine(folder, "private/var/mobile/Media");
            }
            else if (serviceName != "com.apple.afc2")
            {
                return Failed;
            }
            handle = NewHandle(folder);
            return 0;
        }

        public static int AFCConnectionOpen(IntPtr handle, uint ioTimeout, out IntPtr conn)
        {
            string folder = Get<string>(handle);
            conn = folder == null ? IntPtr.Zero : NewHandle(folder);
            return folder == null ? Failed : 0;
        }

        public static int AFCConnectionClose(IntPtr conn)
        {
            Free(conn);
            return 0;
        }

        /// <summary>
        /// The information on a file or folder, read pair by pair with AFCKeyValueRead:
        /// st_size (bytes) and st_ifmt (S_IFREG or S_IFDIR).
        /// </summary>
        public static int AFCFileInfoOpen(IntPtr conn, string path, out IntPtr info)
        {
            info = IntPtr.Zero;
            string file = MapPath(conn, path);
            Queue<string[]> pairs = new Queue<string[]>();
            if (File.Exists(file))
            {
                pairs.Enqueue(new string[] { "st_size", new FileInfo(file).Length.ToString() });
                pairs.Enqueue(new string[] { "st_ifmt", "S_IFREG" });
            }
            else if (file != null && Directory.Exists(file))
            {
                pairs.Enqueue(new string[] { "st_size", "0" });
                pairs.Enqueue(new string[] { "st_ifmt", "S_IFDIR" });
            }
            else
            {
                return ObjectNotFound;
            }
            info = NewHandle(pairs);
            return 0;
        }

        /// <summary>
        /// The next pair of the information; key is null after the last.
        /// </summary>
        public static int AFCKeyValueRead(IntPtr info, out string key, out string value)
        {
            key = null;
            value = null;
            Queue<string[]> pairs = Get<Queue<string[]>>(info);
            if (pairs == null)
            {
                return Failed;
            }
            if (pairs.Count > 0)
            {
                string[] pair = pairs.Dequeue();
                key = pair[0];
                value = pair[1];
            }
            return 0;
        }

        public static int AFCKeyValueClose(IntPtr info)
        {
            Free(info);
            return 0;
        }

        /// <summary>
        /// Opens a file; mode 1 is read only, the only mode served.
        /// </summary>
        public static int AFCFileRefOpen(IntPtr conn, string path, int mode, out long fileRef)
        {
            fileRef = 0;
            string file = MapPath(conn, path);
            if (mode != 1)
            {
                return Failed;
            }
            if (!File.Exists(file))
            {
                return ObjectNotFound;
            }
            fileRef = NewHandle(new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)).ToInt64();
            return 0;
        }

        /// <summary>
        /// Reads up to len bytes into buffer; len becomes the count read, 0 at the end.
        /// </summary>
        public static int AFCFileRefRead(IntPtr conn, long fileRef, byte[] buffer, ref uint len)
        {
            FileStream stream = Get<FileStream>(new IntPtr(fileRef));
            if (stream == null)
            {
                return Failed;
            }
            len = (uint)stream.Read(buffer, 0, (int)Math.Min(len, (uint)buffer.Length));
            return 0;
        }

        public static int AFCFileRefClose(IntPtr conn, long fileRef)
        {
            FileStream stream = Get<FileStream>(new IntPtr(fileRef));
            if (stream != null)
            {
                stream.Close();
            }
            Free(new IntPtr(fileRef));
            return 0;
        }

        /// <summary>
        /// The folder that is the attached iPhone, or null when none is attached.
        /// </summary>
        private static string DeviceFolder()
        {
            string folder = Environment.GetEnvironmentVariable("PCSUITE_IPHONE");
            return !string.IsNullOrEmpty(folder) && Directory.Exists(folder) ? Path.GetFullPath(folder) : null;
        }

        /// <summary>
        /// The local file for a path on the iPhone ("/" separated, from the service's root), or
        /// null for a path that leaves the root.
        /// </summary>
        private static string MapPath(IntPtr conn, string path)
        {
            string file = Get<string>(conn);
            if (file == null || path == null)
            {
                return null;
            }
            foreach (string part in path.Split('/'))
            {
                if (part == "..")
                {
                    return null;
                }
                if (part.Length > 0 && part != ".")
                {
                    file = Path.Combine(file, part);
                }
            }
            return file;
        }

        private static IntPtr NewHandle(object value)
        {
            lock (handles)
            {
                IntPtr handle = new IntPtr(++lastHandle);
                handles[handle] = value;
                return handle;
            }
        }

        private static T Get<T>(IntPtr handle) where T : class
        {
            lock (handles)
            {
                object value;
                return handles.TryGetValue(handle, out value) ? value as T : null;
            }
        }

        private static void Free(IntPtr handle)
        {
            lock (handles)
            {
                handles.Remove(handle);
            }
        }
    }
}
