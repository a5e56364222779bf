namespace ContactSyncGuide
{
    using System;
    using System.Diagnostics;
    using System.IO;

    /// <summary>
    /// An iPhone reached through iTunes' MobileDevice library. Connect reports the phone coming
    /// and going, on the library's thread; files are read over the AFC service, which serves the
    /// whole file system.
    /// </summary>
    internal class iPhone
    {
        // Kept in a field so the delegate lives as long as the library may call it.
        private DeviceNotificationCallback notificationCallback;
        private IntPtr notification;
        private IntPtr device;
        private IntPtr afcConnection;
        private bool connected;

        public event ConnectEventHandler Connect;

        public iPhone()
        {
            this.notificationCallback = new DeviceNotificationCallback(this.NotificationCallback);
            MobileDevice.AMDeviceNotificationSubscribe(this.notificationCallback, 0, 0, 0, out this.notification);
        }

        public bool IsConnected
        {
            get { return this.connected; }
        }

        private void NotificationCallback(ref AMDeviceNotificationCallbackInfo callbackInfo)
        {
            ConnectNotificationMessage message;
            if (callbackInfo.msg == NotificationMessage.Connected)
            {
                this.device = callbackInfo.dev_ptr;
                this.connected = this.ConnectToPhone();
                if (!this.connected)
                {
                    return;
                }
                message = ConnectNotificationMessage.Connected;
            }
            else if (callbackInfo.msg == NotificationMessage.Disconnected && callbackInfo.dev_ptr == this.device)
            {
                this.connected = false;
                MobileDevice.AFCConnectionClose(this.afcConnection);
                this.afcConnection = IntPtr.Zero;
                message = ConnectNotificationMessage.Disconnected;
            }
            else
            {
                return;
            }
            ConnectEventHandler handler = this.Connect;
            if (handler != null)
            {
                handler(this, new ConnectEventArgs(message));
            }
        }

        /// <summary>
        /// Opens a session on the device and an AFC connection to its file system.
        /// </summary>
        private bool ConnectToPhone()
        {
            IntPtr service;
            if (this.afcConnection != IntPtr.Zero)
            {
                MobileDevice.AFCConnectionClose(this.afcConnection);
                this.afcConnection = IntPtr.Zero;
            }
            return MobileDevice.AMDeviceConnect(this.device) == 0
                && MobileDevice.AMDeviceStartSession(this.device) == 0
                && MobileDevice.AMDeviceStartService(this.device, "com.apple.afc2", out service, IntPtr.Zero) == 0
                && MobileDevice.AFCConnectionOpen(service, 0, out this.afcConnection) == 0;
        }

        /// <summary>
        /// Whether a file or folder is at path on the phone.
        /// </summary>
        public bool Exists(string path)
        {
            IntPtr info;
            if (!this.connected || MobileDevice.AFCFileInfoOpen(this.afcConnection, path, out info) != 0)
            {
                return false;
            }
            MobileDevice.AFCKeyValueClose(info);
            return true;
        }

        /// <summary>
        /// Copies the phone's file devicePath to localPath. progress gets the byte counts after
        /// each block and may cancel; completed (either may be null) gets the outcome. Returns
        /// true when the whole file was copied.
        /// </summary>
        public bool DownFromPhone(string devicePath, string localPath, DataTransferDelegate progress, DataTransferCompletedDelegate completed)
        {
            string error = null;
            bool cancel = false;
            long fileRef;
            if (!this.connected)
            {
                error = "The iPhone is not connected.";
            }
            else if (MobileDevice.AFCFileRefOpen(this.afcConnection, devicePath, 1, out fileRef) != 0)
            {
                error = "Cannot open " + devicePath + " on the iPhone.";
            }
            else
            {
                long total = this.GetFileSize(devicePath);
                long done = 0;
                Stopwatch watch = Stopwatch.StartNew();
                byte[] buffer = new byte[0x10000];
                try
                {
                    using (FileStream stream = new FileStream(localPath, FileMode.Create, FileAccess.Write))
                    {
                        uint length = (uint)buffer.Length;
                        while (!cancel && MobileDevice.AFCFileRefRead(this.afcConnection, fileRef, buffer, ref length) == 0 && length > 0)
                        {
                            stream.Write(buffer, 0, (int)length);
                            done += length;
                            length = (uint)buffer.Length;
                            if (progress != null)
                            {
                                int speed = (int)(done * 1000 / Math.Max(1, watch.ElapsedMilliseconds));
                                progress(total, done, speed, devicePath, ref cancel);
                            }
                        }
                    }
                    if (cancel)
                    {
                        error = "Cancelled.";
                    }
                    else if (done < total)
                    {
                        error = "Cannot read " + devicePath + " on the iPhone.";
                    }
                }
                catch (IOException ex)
                {
                    error = ex.Message;
                }
                finally
                {
                    MobileDevice.AFCFileRefClose(this.afcConnection, fileRef);
                }
            }
            if (completed != null)
            {
                completed(error == null, devicePath, error);
            }
            return error == null;
        }

        /// <summary>
        /// st_size of a file on the phone, or 0 when it cannot be read.
        /// </summary>
        private long GetFileSize(string devicePath)
        {
            IntPtr info;
            string key;
            string value;
            long size = 0;
            if (MobileDevice.AFCFileInfoOpen(this.afcConnection, devicePath, out info) == 0)
            {
                while (MobileDevice.AFCKeyValueRead(info, out key, out value) == 0 && key != null)
                {
                    if (key == "st_size")
                    {
                        long.TryParse(value, out size);
                    }
                }
                MobileDevice.AFCKeyValueClose(info);
            }
            return size;
        }
    }
}
