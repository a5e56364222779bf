/*
 * Finds a picture of a phone model and shows it in a WinForms PictureBox, using a local folder as
 * a cache and a download queue for missing images. SetDeviceImage looks up a cached file, either
 * by device name or by the IMEI's first six digits through an INI-style index file. If that fails,
 * it queues a download with the PictureBox as the tag. On a successful download, the completion
 * handler records the file name in the index and shows the picture. One shared instance comes from
 * the Install property.
 */
namespace selmevio.iPhone.PcSuite
{
    using PriviZo.SDK.Utility;
    using selmevio.ndWin32;
    using System;
    using System.Drawing;
    using System.IO;
    using System.Text.RegularExpressions;
    using System.Windows.Forms;

    public class DeviceImageClass : IDisposable
    {
        private string m_deviceImagePath;
        private string m_deviceIniFile;
        /// <summary>
        /// Shared instance behind Install, created on the first get.
        /// </summary>
        private static DeviceImageClass m_install = null;
        private string m_urlFormatDeviceName;
        private string m_urlFormatIMEI;
        /// <summary>
        /// Created on the first download request and then reused for all later downloads.
        /// </summary>
        private DownloadManager m_dlMng;

        /// <summary>
        /// Fixes the cache folder under the SDK data folder and the index file inside it, then
        /// makes sure the folder exists.
        /// </summary>
        private DeviceImageClass()
        {
            this.m_deviceImagePath = PriviZo.SDK.Utility.Folder.DataFolder + "DeviceImage\\";
            this.m_deviceIniFile = this.m_deviceImagePath + "DeviceInfo.ndb";
            this.m_urlFormatDeviceName = "http://devices.example/apps/mobilesnap/{0}.png";
            this.m_urlFormatIMEI = "http://devices.example/apps/MobilePhotosMapping.aspx?imei={0}";
            if (!Directory.Exists(this.m_deviceImagePath))
            {
                Directory.CreateDirectory(this.m_deviceImagePath);
            }
        }

        /// <summary>
        /// Runs when a queued download ends; failed downloads are ignored, so the PictureBox keeps
        /// its current image. The download ID is the args value passed to Add, so the index gets a
        /// section named after its first six digits.
        /// </summary>
        private void dm_DownloadCompletionEvent(object sender, DownloadCompletionEventArgs e)
        {
            if (e.DownloadState == DownloadStates.Successful)
            {
                PictureBox tag = e.Tag as PictureBox;
                this.RecordDeviceImageInfo(e.ID, e.Destination);
                this.SetPictureBox(tag, e.Destination);
            }
        }

        public void Dispose()
        {
        }

        /// <summary>
        /// For an IMEI, reads the ImageFile key from the section named by the IMEI's first six
        /// digits. A found name is made into a full path. Other argument types, or a missing index
        /// file, give an empty string.
        /// </summary>
        private string GetDeviceImageFilePath(string args, ArgsType_String argsType)
        {
            string str;
            switch (argsType)
            {
                case ArgsType_String.IMEI:
                    if (!File.Exists(this.m_deviceIniFile))
                    {
                        break;
                    }
                    str = IniClass.GetIniSectionKey(this.GetTypeAllocationCode(args), "ImageFile", this.m_deviceIniFile);
                    if (!string.IsNullOrEmpty(str))
                    {
                        str = this.m_deviceImagePath + str;
                    }
                    return str;
            }
            return string.Empty;
        }

        /// <summary>
        /// Returns the first six characters only when the trimmed text has 6 to 17 characters and
        /// the whole untrimmed text is digits. For example, "35123456789012" gives "351234", but "
        /// 351234" gives empty because the space fails the pattern.
        /// </summary>
        private string GetTypeAllocationCode(string IMEI)
        {
            if (((IMEI.Trim() == string.Empty) || (IMEI.Trim().Length < 6)) || ((IMEI.Trim().Length > 0x11) || !Regex.IsMatch(IMEI, @"^\d*$")))
            {
                return string.Empty;
            }
            return IMEI.Substring(0, 6);
        }

        private void RecordDeviceImageInfo(string imei, string filePath)
        {
            IniClass.SetIniSectionKey(this.GetTypeAllocationCode(imei), "ImageFile", Path.GetFileName(filePath), this.m_deviceIniFile);
        }

        /// <summary>
        /// Does nothing for empty args or a null PictureBox.
        /// </summary>
        public void SetDeviceImage(string args, ArgsType_String argsType, PictureBox pictureBox)
        {
            if (!string.IsNullOrEmpty(args) && (pictureBox != null))
            {
                switch (argsType)
                {
                    case ArgsType_String.IMEI:
                    {
                        string deviceImageFilePath = this.GetDeviceImageFilePath(args, ArgsType_String.IMEI);
                        if ((deviceImageFilePath != string.Empty) && File.Exists(deviceImageFilePath))
                        {
                            this.SetPictureBox(pictureBox, deviceImageFilePath);
                        }
                        else
                        {
                            // With no recorded name, the download goes to a new GUID-named file.
                            // Otherwise the recorded name is reused, so a missing file is
                            // downloaded again to the same path.
                            if (string.IsNullOrEmpty(deviceImageFilePath))
                            {
                                deviceImageFilePath = this.m_deviceImagePath + Guid.NewGuid().ToString();
                            }
                            string url = string.Format(this.m_urlFormatIMEI, args);
                            if (this.m_dlMng == null)
                            {
                                this.m_dlMng = new DownloadManager();
                                // Removing before adding keeps the handler attached only once.
                                this.m_dlMng.DownloadCompletionEvent -= new DownloadCompletionEvent(this.dm_DownloadCompletionEvent);
                                this.m_dlMng.DownloadCompletionEvent += new DownloadCompletionEvent(this.dm_DownloadCompletionEvent);
                            }
                            this.m_dlMng.Add(url, deviceImageFilePath, args, pictureBox);
                        }
                        return;
                    }
                    case ArgsType_String.DeviceName:
                    {
                        // Device-name images are cached under the name itself, with no extension
                        // added.
                        string file = this.m_deviceImagePath + args;
                        if (File.Exists(file))
                        {
                            this.SetPictureBox(pictureBox, file);
                        }
                        else
                        {
                            string str2 = string.Format(this.m_urlFormatDeviceName, args);
                            if (this.m_dlMng == null)
                            {
                                this.m_dlMng = new DownloadManager();
                                this.m_dlMng.DownloadCompletionEvent -= new DownloadCompletionEvent(this.dm_DownloadCompletionEvent);
                                this.m_dlMng.DownloadCompletionEvent += new DownloadCompletionEvent(this.dm_DownloadCompletionEvent);
                            }
                            this.m_dlMng.Add(str2, file, args, pictureBox);
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Uses the model's string form as the device name.
        /// </summary>
        public void SetDeviceImage(DeviceModel deviceModel, PictureBox pictureBox)
        {
            this.SetDeviceImage(deviceModel.ToString(), ArgsType_String.DeviceName, pictureBox);
        }

        private void SetPictureBox(PictureBox pictureBox, string file)
        {
            // Calls from a thread other than the control's are marshalled through Invoke back into
            // this method.
            if ((pictureBox != null) && pictureBox.InvokeRequired)
            {
                pictureBox.Invoke(new SetPictureBoxDelegate(this.SetPictureBox), new object[] { pictureBox, file });
            }
            else if (File.Exists(file) && (pictureBox != null))
            {
                Image image = null;
                using (FileStream stream = new FileStream(file, FileMode.Open, FileAccess.Read))
                {
                    using (Image loaded = Image.FromStream(stream))
                    {
                        // The decoded image is copied into a new Bitmap so the stream and file can
                        // be closed right away. This keeps the file from staying locked against
                        // later downloads to the same path.
                        image = new Bitmap(loaded);
                    }
                }
                pictureBox.Image = image;
                pictureBox.SizeMode = PictureBoxSizeMode.Zoom;
                pictureBox.Invalidate();
            }
        }

        public static DeviceImageClass Install
        {
            get
            {
                if (m_install == null)
                {
                    m_install = new DeviceImageClass();
                }
                return m_install;
            }
            // Replacing the instance changes what every later caller gets; setting null makes the
            // next get build a fresh one.
            set
            {
                m_install = value;
            }
        }

        public string DeviceImagePath
        {
            get
            {
                return this.m_deviceImagePath;
            }
            // Later lookups and downloads use the new folder, but the index file path set in the
            // constructor stays the same.
            set
            {
                this.m_deviceImagePath = value;
                if (!Directory.Exists(this.m_deviceImagePath))
                {
                    Directory.CreateDirectory(this.m_deviceImagePath);
                }
            }
        }

        private delegate void SetPictureBoxDelegate(PictureBox pictureBox, string file);
    }
}
