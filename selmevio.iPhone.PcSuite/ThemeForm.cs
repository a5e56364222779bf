/*
 * Manages themes on a connected Windows Mobile device through two tabs: a web tab whose embedded
 * browser previews and downloads themes from a portal, and a phone tab that lists the device's
 * theme files as thumbnail items. InitControls reads screen size and OS code from
 * DeviceInformation, builds the portal query string, resets a temp folder, copies each device
 * theme into it and pulls a preview image out with expand.exe. Each ndThemeItem keeps its device
 * path in MobilePath, its local copy in LocalThemePath and its preview image path in Tag. Browser
 * navigations to preview and readfile links are intercepted instead of followed.
 * isImageFromNetWork decides whether Set Theme downloads the previewed web theme or applies the
 * focused device item. lastTheme remembers the theme that was active before the last apply, so
 * Cancel can restore it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

using System.Windows.Forms;
using System.Xml;
using WindowsMobile;
using selmevio.ndWin32;
using PriviZo;
using selmevio.brireRo;
using ResourceDll;
using DeviceInformation = WindowsMobile.DeviceInformation;
using Application = System.Windows.Forms.Application;
using Process = System.Diagnostics.Process;

namespace selmevio.iPhone.PcSuite
{
    public partial class ThemeForm : GuiBaseForm
    {
        /// <summary>
        /// 手机仿真主题的临时目录
        /// </summary>
        private string localThemePath = PublicModule.gstrTempFolder.TrimEnd('\\') + "\\themeTemp\\";
        /// <summary>
        /// Holds the Tag (the preview image path, not the theme path) of the item last clicked.
        /// SelectLocalTap reloads the preview from it when the phone tab is shown. It stays empty
        /// until some item has been clicked.
        /// </summary>
        private string currentSelectTheme = string.Empty;
        /// <summary>
        /// Device theme that was current just before SetTheme or btnSetThemeS60 applied another
        /// one. btnCancelTheme re-applies it, and does nothing while it is blank.
        /// </summary>
        private string lastTheme = string.Empty;
        /// <summary>
        /// Shared helper for every file copy between the PC and the device: downloads in
        /// DownloadTheme, uploads in AddTheme and the helper push in checkCusTsk.
        /// </summary>
        private FileHelper fileHelper = new FileHelper();
        /// <summary>
        /// Receives the device's screen width and height, OS code and menu and shell heights in
        /// InitControls. Only the width and height are passed on here, to size the preview frame.
        /// </summary>
        private SolvaVel.UILibrary.Wallpaper.WallData wd = new SolvaVel.UILibrary.Wallpaper.WallData();
        /// <summary>
        /// Preview image shown on the web tab. InitControls sets it to the preview of the device's
        /// current theme. Each web preview replaces it, and setPicThemeImage clears it when the
        /// file is missing.
        /// </summary>
        private string currentThemeImagePath = string.Empty;
        /// <summary>
        /// 手机主题类型
        /// </summary>
        [Flags]
        public enum DeviceType
        {
            Unknown = 0,
            /// <summary>
            /// s60
            /// </summary>
            Symbian = 1,
            PPC = 2,
            /// <summary>
            /// 标准尺寸windowmobile
            /// </summary>
            SP = 3
        }

        [Flags]
        private enum ThemeType
        {
            NetWork = 0,
            PC = 1,
            Phone = 2
        }

        /// <summary>
        /// Subscribes to the device's connect and disconnect events. OnFormClosed removes the same
        /// handlers, so the shared Device instance stops calling into a closed form.
        /// </summary>
        public ThemeForm()
        {
            InitializeComponent();
            MaximizeBox = false;
            Device.Instance.Connected += new WindowsMobile.ActiveHandler(Instance_Connected);
            Device.Instance.Disconnect += new WindowsMobile.InactiveHandler(Instance_Disconnect);
            tabNetWork.Checked = true;
        }


        #region INIT
        #region ConnectStateChange
        /// <summary>
        /// Lets the device event handlers marshal ConnectStateChange onto the UI thread with a bool
        /// argument.
        /// </summary>
        private delegate void ConnectStateChangeDelegate(bool isConnected);
        /// <summary>
        /// Device events can arrive on a worker thread. Both branches fetch the cookie for the
        /// device serial first and then enable the panels, directly or through Invoke, so controls
        /// are only touched on the UI thread.
        /// </summary>
        private void Instance_Connected()
        {
            if (InvokeRequired)
            {
                //设置cookie
                ValidateImei.GetCookie(DeviceInformation.Serial);
                // Invoke blocks the event thread until the UI thread has run ConnectStateChange,
                // so the panels are already enabled when the event returns.
                Invoke(new ConnectStateChangeDelegate(ConnectStateChange), true);
            }
            else
            {
                //设置cookie
                ValidateImei.GetCookie(DeviceInformation.Serial);
                ConnectStateChange(true);
            }
        }
        private void Instance_Disconnect()
        {
            if (InvokeRequired)
            {
                Invoke(new ConnectStateChangeDelegate(ConnectStateChange), false);
            }
            else
            {
                ConnectStateChange(false);
            }
        }
        /// <summary>
        /// Toggling the two containers enables or disables everything inside them at once: the
        /// theme list, the browser and the Set and Cancel buttons. The tabs, Export and Close sit
        /// outside both containers and stay usable.
        /// </summary>
        private void ConnectStateChange(bool isConnected)
        {
            pnlRight.Enabled = isConnected;
            pnlToolbar.Enabled = isConnected;
        }

        #endregion
        /// <summary>
        /// One-time setup, run in this order: show the wait form, read screen size and OS, build
        /// the web URL, reset the temp folder, load the device list, find the current theme's
        /// preview, check the helper exe, then show the selected tab. LoadList needs the temp
        /// folder to exist, and the current-theme lookup needs the items LoadList creates.
        /// </summary>
        protected override void InitControls()
        {
            base.InitControls();
            // Everything below runs on the UI thread. DoEvents lets the wait form paint before the
            // blocking device work starts, and the form stays open until the list has been loaded.
            WaitForm frmWait = new WaitForm();
            frmWait.ShowAndSetText(MyResource.GetString("Theme.Connect"));
            Application.DoEvents();
            btnCancelTheme.Enabled = false;
            //取得手机屏幕大小
            if (DeviceInformation.Contains(DeviceInformation.CXScreen) && DeviceInformation.Contains(DeviceInformation.CYScreen))
            {
                // Example: a device that reports 480 and 640 gives wd 480x640 and a preview frame
                // of the same size. If either key is missing, both fall back to 240x320.
                this.wd.Width = DeviceInformation.CXScreen;
                this.wd.Height = DeviceInformation.CYScreen;
            }
            else
            {
                //默认值
                this.wd.Width = 240;
                this.wd.Height = 320;
            }
            mobileShow.MobileSize = new System.Drawing.Size(wd.Width, wd.Height);
            //系统类型
            if (DeviceInformation.Contains(DeviceInformation.Param))
            {
                // Menu and shell heights are read only when the OS code is known. Otherwise the OS
                // is set to 2 and the heights keep whatever default WallData gives them.
                this.wd.OS = (int)DeviceInformation.Param;
                if (DeviceInformation.Contains(DeviceInformation.CYMenu))
                {
                    this.wd.MenuY = DeviceInformation.CYMenu;
                }
                if (DeviceInformation.Contains(DeviceInformation.CYShell))
                {
                    this.wd.ShellY = DeviceInformation.CYShell;
                }
            }
            else
            {
                //默认值
                this.wd.OS = 2;
            }
            // Stays 0 when no device is connected, so the switch below still appends the sp
            // platform parameters.
            int sysType = 0;
            StringBuilder sb = new StringBuilder();
            string FormUrl = "http://portal.example/Theme/All/Index.aspx?platform=wm&imei={0}&themeflag=1";
            FormUrl = string.Format(FormUrl, DeviceInformation.Serial);
            // A base address goes into sb only while a device is connected. Without a device, sb
            // starts with "&psys=", the http test further down fails, and the browser is sent to
            // about:blank.
            if (Device.Instance.IsConnected)
            {
                //有连接手机时不显示
                btnSetThemeS60.Visible = false;
                sysType = GetSystemType();
                string lang = Resource.GetInstance().CurrentLang.ToLower();
                // Cultures starting with "en-" get the English mini page. Every other language
                // gets FormUrl, whose imei parameter is filled with the device serial.
                if (lang.StartsWith("en-"))
                {
                    sb.Append("http://mobile.example/mini/wm/theme/?lang=en-US&themeflag=1");
                }
                else
                {
                    sb.Append(FormUrl);
                }
            }

            // Example: Param 1 appends ppc parameters and Param 0 appends sp parameters. Any other
            // value appends no platform parameter at all.
            switch (sysType)
            {
                case 1:
                    sb.Append("&psys=" + "ppc" + "&psysver=" + "6.0");

                    break;
                case 0:
                    sb.Append("&psys=" + "sp" + "&psysver=" + "6.0");

                    break;
            }
            if (DeviceInformation.Contains(DeviceInformation.CXScreen) && DeviceInformation.Contains(DeviceInformation.CYScreen))
            {
                // Example: a 240 by 320 screen appends "&resolution=240*320".
                sb.Append("&resolution=" + DeviceInformation.CXScreen + "*" + DeviceInformation.CYScreen);
            }
            sb.Append("&91Ver=" + WindowsComputer.ComputerInformation.PCSuiteVersion);
            if (sb.ToString().StartsWith("http"))
            {
                // The URL is assigned only when sb holds an absolute http address, because a bare
                // query fragment would make the Uri constructor throw.
                webBrowser.Url = new System.Uri(sb.ToString());
            }
            else
            {
                webBrowser.Url = new System.Uri("about:blank");
            }

            btnDelete.Enabled = false;
            btnDownload.Enabled = false;

            // The temp folder is deleted and recreated on each init, so theme copies and preview
            // files from an earlier session do not mix with this one. Failures are swallowed. If
            // the delete fails, the old folder and its files are reused.
            if (Directory.Exists(localThemePath))
            {
                try
                {
                    Directory.Delete(localThemePath,true);
                }
                catch
                {
                }
            }
            if (!Directory.Exists(localThemePath))
            {
                try
                {
                    Directory.CreateDirectory(localThemePath);
                }
                catch
                {
                }
            }

            // Both panels fill pnlRight. The tab handlers keep exactly one of them visible.
            pnlBrowser.Dock = DockStyle.Fill;
            pnliPhonePaper.Dock = DockStyle.Fill;

            LoadList(frmWait);

            // Matches the device's current theme path against each item's MobilePath and keeps
            // that item's preview path. SelectNetworkTap shows it as the initial web-tab image. If
            // no item matches, currentThemeImagePath stays empty and no preview appears.
            string curThemePath = getCurrentTheme();
            if (curThemePath != string.Empty)
            {
                foreach (Control c in flowLayoutPanel1.Controls)
                {
                    if (((ndThemeItem)c).MobilePath == curThemePath)
                    {
                        currentThemeImagePath = ((ndThemeItem)c).Tag.ToString();
                        break;
                    }
                }
            }
            // Hides the preview control's phone-result radio button.
            mobileShow.RbtnMobileVisible = false;
            frmWait.Close();
            // checkCusTsk runs after the wait form closes, so its copy and any warning box are not
            // hidden behind it. A failure only shows a message; the form stays open.
            if (!checkCusTsk())
            {
                MessageBox.Show(selmevio.ndWin32.Resource.GetInstance().GetString("Theme.Message.LackFile"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK);
            }
            // Shows the tab given by currentTabSelectedIndex. The field starts at 0, which matches
            // the web tab being checked.
            SelectedPageChanged();
        }

        /// <summary>
        /// Assigns the state images: Set Theme uses the red set, the list buttons the button1 set,
        /// and Export and Close the plain button set. The three select buttons get an icon plus the
        /// selected-item image for hover and press.
        /// </summary>
        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            base.ndGuiBackground = MyResourceDLL.GetImage("background_left_right");

            #region 按钮
            #region 启动主题
            btnSetTheme.ndImageMouseDown = MyResourceDLL.GetImage("btnRed_d");
            btnSetTheme.ndImageMouseHover = MyResourceDLL.GetImage("btnRed_h");
            btnSetTheme.ndImageMouseLeave = MyResourceDLL.GetImage("btnRed");
            #endregion

            #region 撤销主题
            btnCancelTheme.ndImageMouseDown = MyResourceDLL.GetImage("button1_d");
            btnCancelTheme.ndImageMouseHover = MyResourceDLL.GetImage("button1_h");
            btnCancelTheme.ndImageMouseLeave = MyResourceDLL.GetImage("button1");
            #endregion

            #region 添加主题
            btnAdd.ndImageMouseDown = MyResourceDLL.GetImage("button1_d");
            btnAdd.ndImageMouseHover = MyResourceDLL.GetImage("button1_h");
            btnAdd.ndImageMouseLeave = MyResourceDLL.GetImage("button1");
            #endregion

            #region 删除主题
            btnDelete.ndImageMouseDown = MyResourceDLL.GetImage("button1_d");
            btnDelete.ndImageMouseHover = MyResourceDLL.GetImage("button1_h");
            btnDelete.ndImageMouseLeave = MyResourceDLL.GetImage("button1");
            #endregion

            #region 重命名
            btnRename.ndImageMouseDown = MyResourceDLL.GetImage("button1_d");
            btnRename.ndImageMouseHover = MyResourceDLL.GetImage("button1_h");
            btnRename.ndImageMouseLeave = MyResourceDLL.GetImage("button1");
            #endregion

            #region 导出
            btnDownload.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            btnDownload.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            btnDownload.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            #endregion
            #region 关闭
            btn_exit.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            btn_exit.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            btn_exit.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            #endregion
            #region 全选
            btnSelectAll.ndIconImage = MyResourceDLL.GetImage("SelectAll");
            btnSelectAll.ndImageMouseDown = MyResourceDLL.GetImage("Item_Selected");
            btnSelectAll.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected");
            #endregion
            #region 不选 
            btnSelectNone.ndIconImage = MyResourceDLL.GetImage("SelectNone");
            btnSelectNone.ndImageMouseDown = MyResourceDLL.GetImage("Item_Selected");
            btnSelectNone.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected");
            #endregion
            #region 反选
            btnReSelect.ndIconImage = MyResourceDLL.GetImage("SelectInv");
            btnReSelect.ndImageMouseDown = MyResourceDLL.GetImage("Item_Selected");
            btnReSelect.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected");
            #endregion
            #endregion
            // The window region is built from ndGuiBackground, so this call must come after that
            // image is assigned above.
            ThemeForm_Resize(null,null);
        }

        /// <summary>
        /// Replaces the designer's "#" placeholder captions with localized strings for the title,
        /// tabs, buttons and preview control.
        /// </summary>
        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Theme.Text");
            tabNetWork.TitleText = MyResource.GetString("Theme.TabPage.WebTheme");
            tabMobilePaper.TitleText = MyResource.GetString("Theme.TabPage.PhoneTheme");
            #region 按钮
            btnReSelect.Text = MyResource.GetString("Common.Button.ReSelect");
            btnSelectNone.Text = MyResource.GetString("Common.Button.SelectNone");
            btnSelectAll.Text = MyResource.GetString("Common.Button.SelectAll");
            lblBrowse.Text = MyResource.GetString("Wallpaper.Label.Browse");
            btnAdd.ndText = MyResource.GetString("Theme.Button.AddTheme");
            btnCancelTheme.ndText = MyResource.GetString("Theme.Button.CancelTheme");
            btnDelete.ndText = MyResource.GetString("Common.Button.Delete");
            btnRename.ndText = MyResource.GetString("Common.Button.Rename");
            btnSetTheme.ndText = MyResource.GetString("Theme.Button.SetTheme");
            btn_exit.ndText = MyResource.GetString("Common.Button.Exit");
            btnDownload.ndText = MyResource.GetString("Common.Button.Export");
            #endregion
            #region mobileshow控件
            mobileShow.RbtnFitSizeText = MyResource.GetString("ScreenSnap.Mobileshow.FitSize");
            mobileShow.RbtnMobileText = MyResource.GetString("ScreenSnap.Mobileshow.PhoneResult");
            mobileShow.RbtnRealSizeText = MyResource.GetString("ScreenSnap.Mobileshow.RealSize");
            mobileShow.NoShowImage = MyResource.GetString("ScreenControl.Message.NoPhoto");
            #endregion
        }
        /// <summary>
        /// Removing with new delegate instances works because delegate removal compares target and
        /// method, not the instance.
        /// </summary>
        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            Device.Instance.Connected -= new WindowsMobile.ActiveHandler(Instance_Connected);
            Device.Instance.Disconnect -= new WindowsMobile.InactiveHandler(Instance_Disconnect);
            base.OnFormClosed(e);
        }
        #region 加载手机端和平台端主题

        /// <summary>
        /// 加载手机端主题列表
        /// </summary>
        private void LoadList(WaitForm frmWait)
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                flowLayoutPanel1.Controls.Remove(c);
            }

            // GetAllTheme returns device file paths. Each one is copied and decompressed in
            // PanelAddPicture while the wait form shows its file name. The connection is checked
            // per file, so a disconnect partway through stops any further items from being added.
            string[] mtt = WindowsMobile.Theme.GetAllTheme();
            foreach (string file in mtt)
            {
                if (Device.Instance.IsConnected)
                {
                    PanelAddPicture(file, false);
                    frmWait.ShowAndSetText(MyResource.GetString("Theme.ContactPrompt") +"  "+ Path.GetFileName(file));
                }
            }

            // Focusing the first item sets the preview and currentSelectTheme. EnableControls then
            // sets the button states from the item count and the checked items.
            if (flowLayoutPanel1.Controls.Count > 0)
            {
                objPicture_PictureClick(flowLayoutPanel1.Controls[0], EventArgs.Empty);
            }
            EnableControls();
        }
        #endregion

        #region 加载主题

        /// <summary>
        /// 添加手机端主题
        /// </summary>
        private void PanelAddS6o(string displayText, int themeId, bool isSelect)
        {
            // Builds an item with no image and no local copy. MobilePath holds the numeric id as
            // text and Tag is empty, so clicking it clears the preview (LoadLeftPictureBox treats
            // an empty path as no image). Export skips it because LocalThemePath is unset.
            ndThemeItem objPicture = new ndThemeItem();
            objPicture.BorderStyle = BorderStyle.None;
            objPicture.SizeMode = PictureBoxSizeMode.StretchImage;
            objPicture.ThemeName = displayText;
            objPicture.MobilePath = themeId.ToString();
            objPicture.Tag = "";
            objPicture.PictureClick += objPicture_PictureClick;
            objPicture.LabelEdited += objPicture_LabelEdited;
            objPicture.CheckedChanged += objPicture_CheckedChanged;

            flowLayoutPanel1.Controls.Add(objPicture);
            if (isSelect)
            {
                objPicture_PictureClick(objPicture, EventArgs.Empty);
            }

            Application.DoEvents();
        }
        /// <summary>
        /// Copies a device theme into the temp folder under its own file name. It returns the local
        /// path, or "" when the device is disconnected or the copy fails. Example: a device file
        /// named Blue.tsk lands at localThemePath + "Blue.tsk".
        /// </summary>
        private string DownloadTheme(string themeName)
        {
            if (Device.Instance.IsConnected)
            {
                string localThemeName = localThemePath + Path.GetFileName(themeName);

                if (fileHelper.CopyFromDevice(themeName, localThemeName))
                {
                    return localThemeName;
                }
            }
            return "";
        }
        /// <summary>
        ///加载左侧大图
        /// </summary>
        private void LoadLeftPictureBox(string strPicPath)
        {
            // Clearing the flag makes Set Theme apply the focused device item instead of
            // downloading a web theme.
            isImageFromNetWork = false;

            if (strPicPath == string.Empty || !File.Exists(strPicPath))
            {
                mobileShow.ImageShow = null;
                return;
            }

            // The image is copied into a new Bitmap and the original is disposed, which releases
            // the file lock, so the temp preview file can later be overwritten or deleted.
            Image img = Image.FromFile(strPicPath);
            mobileShow.ImageShow = new Bitmap(img);
            img.Dispose();
        }

        /// <summary>
        /// Themes that fail to download are skipped and never appear in the list. If decompression
        /// fails, the item is still added, with no image and an empty Tag.
        /// </summary>
        private void PanelAddPicture(string themePhonePath, bool isSelect)
        {
            //下载主题
            string themeDownloadPath = DownloadTheme(themePhonePath);
            if (themeDownloadPath == string.Empty)
            {
                return;
            }

            //解压主题，取出图片
            string pictureFile = DeCompression(themeDownloadPath);

            ndThemeItem objPicture = new ndThemeItem();
            objPicture.BorderStyle = BorderStyle.None;
            objPicture.SizeMode = PictureBoxSizeMode.StretchImage;

            //本机图片
            if (File.Exists(pictureFile))
            {
                objPicture.LoadImage(pictureFile);
            }

            // Example: a local copy at temp\Blue.tsk gives the label "Blue". MobilePath is used
            // for set, delete and rename, LocalThemePath for export, and Tag for the preview.
            objPicture.ThemeName = Path.GetFileNameWithoutExtension(themeDownloadPath);
            objPicture.LocalThemePath = themeDownloadPath;
            objPicture.MobilePath = themePhonePath;
            objPicture.Tag = pictureFile;
            objPicture.PictureClick += objPicture_PictureClick;
            objPicture.LabelEdited += objPicture_LabelEdited;
            objPicture.CheckedChanged += objPicture_CheckedChanged;

            flowLayoutPanel1.Controls.Add(objPicture);

            // AddTheme passes true, so a newly uploaded theme becomes the focused item and is
            // previewed at once.
            if (isSelect)
            {
                objPicture_PictureClick(objPicture, EventArgs.Empty);
            }

            // Loading runs on the UI thread, so DoEvents lets the list repaint after each item is
            // added.
            Application.DoEvents();
        }
        /// <summary>
        /// Add and Close are always turned on. Delete and Export follow whether any item is
        /// checked, through objPicture_CheckedChanged with a null sender. Set, Rename and the three
        /// select buttons follow whether the list is empty.
        /// </summary>
        public void EnableControls()
        {
            btnAdd.Enabled = true;
            btn_exit.Enabled = true;

            objPicture_CheckedChanged(null, EventArgs.Empty);

            if (flowLayoutPanel1.Controls.Count == 0)
            {
                btnSetTheme.Enabled = false;
                btnRename.Enabled = false;
                btnDownload.Enabled = false;
                btnSelectAll.Enabled = false;
                btnSelectNone.Enabled = false;
                btnReSelect.Enabled = false;
            }
            else
            {
                btnSetTheme.Enabled = true;
                btnRename.Enabled = true;
                btnReSelect.Enabled = true;
                btnSelectAll.Enabled = true;
                btnSelectNone.Enabled = true;
                btnReSelect.Enabled = true;
            }
        }
        /// <summary>
        /// The string argument is ignored. This overload only turns off every action button while
        /// an export runs, and the parameterless overload turns them back on afterwards.
        /// </summary>
        public void EnableControls(string loading)
        {
            btnAdd.Enabled = false;
            btn_exit.Enabled = false;
            btnDelete.Enabled = false;
            btnDownload.Enabled = false;
            btnRename.Enabled = false;
            btnReSelect.Enabled = false;
            btnSelectAll.Enabled = false;
            btnSelectNone.Enabled = false;
            btnSetTheme.Enabled = false;
        }

        private string getCurrentTheme()
        {
            return WindowsMobile.Theme.GetCurrentTheme();
        }

        /// <summary>
        /// Recursively copies only *.png files, rebuilding the subfolder tree under destDir. Other
        /// file types are skipped. Any exception stops the rest of the copy without reporting it.
        /// </summary>
        private void localCopyDir(string sourceDir, string destDir)
        {
            try
            {
                destDir = destDir.TrimEnd('\\') + "\\";
                if (!Directory.Exists(destDir))
                {
                    Directory.CreateDirectory(destDir);
                }

                DirectoryInfo dirInfo = new DirectoryInfo(sourceDir);
                FileInfo[] files = dirInfo.GetFiles("*.png");
                foreach (FileInfo file in files)
                {
                    // Existing files of the same name in the destination are overwritten.
                    file.CopyTo(destDir + file.Name, true);
                }

                DirectoryInfo[] dirs = dirInfo.GetDirectories();
                foreach (DirectoryInfo dir in dirs)
                {
                    localCopyDir(dir.FullName, destDir + dir.Name);
                }
            }
            catch
            {
            }
        }
        #endregion

        #region 事件处理

        /// <summary>
        /// Keeps exactly one focused item: it clears focus on every other item, then focuses the
        /// sender, shows its preview and records its Tag. Both add methods set Tag to a string,
        /// which the ToString calls below rely on.
        /// </summary>
        private void objPicture_PictureClick(object sender, EventArgs e)
        {
            if (sender == null)
            {
                return;
            }

            ndThemeItem current = (ndThemeItem)sender;
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                if (((ndThemeItem)c).IsOnFocus && (ndThemeItem)c != current)
                {
                    ((ndThemeItem)c).IsOnFocus = false;
                }

            }

            current.IsOnFocus = true;
            LoadLeftPictureBox(current.Tag.ToString());
            currentSelectTheme = current.Tag.ToString();
            flowLayoutPanel1.ScrollControlIntoView(sender as Control);
        }

        /// <summary>
        /// Runs after an inline label edit and renames the device file, keeping its folder and
        /// extension. Example: old path \A\Blue.tsk with new name Red gives \A\Red.tsk. If that
        /// path already exists, or the rename fails, the label goes back to oldName.
        /// </summary>
        private void objPicture_LabelEdited(object sender, string oldName, string newName)
        {
            ndThemeItem current = (ndThemeItem)sender;
            string oldMobilePath = current.MobilePath;
            string newMobilePath = oldMobilePath.Substring(0, oldMobilePath.LastIndexOf('\\') + 1)
                                                                    + newName + Path.GetExtension(oldMobilePath);
            if (!FileDevice.Exists(newMobilePath))
            {
                WaitForm frmWait = new WaitForm();
                frmWait.ShowAndSetText(MyResource.GetString("Theme.Message.RenameTheme"));
                // FileDevice.Rename receives only the new file name, not the full target path.
                if (FileDevice.Rename(oldMobilePath, Path.GetFileName(newMobilePath)))
                {
                    //下载主题
                    Application.DoEvents();
                    // The file is downloaded again under its new name, so LocalThemePath (the
                    // export source) matches the renamed file. Tag is left alone, so the preview
                    // image stays the same.
                    string themeDownloadPath = DownloadTheme(newMobilePath);
                    current.MobilePath = newMobilePath;
                    current.LocalThemePath = themeDownloadPath;
                }
                else
                {
                    current.ThemeName = oldName;
                }
                frmWait.Close();
            }
            else
            {
                current.ThemeName = oldName;
            }
        }

        /// <summary>
        /// Stops at the first checked item it finds. It ignores sender, so EnableControls can call
        /// it with null.
        /// </summary>
        private void objPicture_CheckedChanged(object sender, EventArgs e)
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                if (((ndThemeItem)c).Checked)
                {
                    btnDelete.Enabled = true;
                    btnDownload.Enabled = true;
                    return;
                }
            }

            btnDelete.Enabled = false;
            btnDownload.Enabled = false;
        }
        #endregion

        #region 控件事件处理  

        /// <summary>
        /// Lets the user pick several .tsk files and uploads each one in turn through AddTheme,
        /// with the wait form showing the file being added.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            OpenFileDialog odlg = new OpenFileDialog();
            odlg.Filter = "Themes files(*.tsk)|*.tsk";
            odlg.Multiselect = true;
            if (DialogResult.OK == odlg.ShowDialog())
            {
                string[] files = odlg.FileNames;
                WaitForm frmWait = new WaitForm();
                frmWait.ShowAndSetText(MyResource.GetString("Theme.Message.AddTheme"));
                for (int i = 0; i < files.Length; i++)
                {

                    frmWait.ShowAndSetText(MyResource.GetString("Theme.Message.AddTheme") + ":" + files[i]);
                    AddTheme(files[i]);
                }
                frmWait.Close();
            }
        }

        /// <summary>
        /// Uploads a local theme file to the device folder under a name that does not clash with an
        /// existing file, then adds it to the list as the focused item. It returns the chosen
        /// device path, or "" when no device is connected. It refreshes the phone-tab preview and
        /// buttons in every case.
        /// </summary>
        private string AddTheme(string localFileName)
        {
            string themeName = string.Empty;

            if (Device.Instance.IsConnected)
            {
                //自动创建文档
                DeviceFolder folder = new DeviceFolder();
                // The parent folder and its Theme subfolder are created on the device if missing,
                // before anything is copied into them.
                if (!DirectoryDevice.Exists(folder.Mobile91))
                {
                    DirectoryDevice.Create(folder.Mobile91);
                }
                if (!DirectoryDevice.Exists(folder.Mobile91 + "Theme\\"))
                {
                    DirectoryDevice.Create(folder.Mobile91 + "Theme\\");
                }
                //防止重名覆盖
                themeName = folder.Mobile91 + "Theme\\" + Path.GetFileName(localFileName);
                themeName = @"\My Documents\91Mobile\Theme\" + Path.GetFileName(localFileName);
                int i = 1;
                // Example: if Blue.tsk exists, the next tries are Blue_1.tsk, then Blue_2.tsk, and
                // so on until a free name is found.
                while (FileDevice.Exists(themeName))
                {
                    themeName = @"\My Documents\91Mobile\Theme\" + Path.GetFileNameWithoutExtension(localFileName) + "_" + i + Path.GetExtension(localFileName);
                    i++;
                }
                // The item is added only when the copy succeeds. The chosen name is returned
                // either way.
                if (fileHelper.CopyToDevice(localFileName, themeName))
                {
                    PanelAddPicture(themeName, true);
                }
            }
            // Reloads the preview for currentSelectTheme and recomputes the buttons, even when the
            // web tab is the one showing.
            SelectLocalTap();
            return themeName;
        }

        /// <summary>
        /// After a confirmation whose default answer is No, a first pass counts the checked items
        /// for the progress text and a second pass deletes them.
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (flowLayoutPanel1.Controls.Count > 0)
            {
                if (MessageBox.Show(MyResource.GetString("Theme.Message.IsDeleteTheme"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes)
                {
                    int num = 0;
                    // Walking backwards means the RemoveAt(i) calls in the second loop do not
                    // shift any index that has not been visited yet.
                    for (int i = flowLayoutPanel1.Controls.Count - 1; i >= 0; i--)
                    {
                        ndThemeItem objPicture = (ndThemeItem)flowLayoutPanel1.Controls[i];
                        if (objPicture.Checked)
                        {
                            num++;
                        }
                    }

                    bool focusDel = false;
                    WaitForm frmWait = new WaitForm();
                    int t = 0;
                    //只能删除选中的主题
                    for (int i = flowLayoutPanel1.Controls.Count - 1; i >= 0; i--)
                    {
                        ndThemeItem objPicture = (ndThemeItem)flowLayoutPanel1.Controls[i];
                        if (objPicture.Checked)
                        {
                            // The text is shown before each deletion, so it counts deletions
                            // already done. Example: three checked items show 0/3, 1/3, then 2/3.
                            frmWait.ShowAndSetText(MyResource.GetString("Theme.Message.DeleteTheme") + t.ToString() + "/" + num.ToString());
                            t++;
                            try
                            {
                                if (objPicture.IsOnFocus)
                                {
                                    focusDel = true;
                                }

                                // The device file is deleted only when connected and present, but
                                // the item is removed from the list either way. If an exception is
                                // thrown, the item stays, a message appears, and the loop goes on
                                // to the next item.
                                if (Device.Instance.IsConnected && FileDevice.Exists(objPicture.MobilePath))
                                {
                                    FileDevice.Delete(objPicture.MobilePath);
                                }
                                flowLayoutPanel1.Controls.RemoveAt(i);
                            }
                            catch (Exception ex)
                            {
                                MessageBox.Show(ex.Message, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }
                    }
                    frmWait.Close();
                    // If the focused item was removed, focus moves to the first remaining item. If
                    // nothing remains, the preview is cleared.
                    if (focusDel && flowLayoutPanel1.Controls.Count > 0)
                    {
                        objPicture_PictureClick(flowLayoutPanel1.Controls[0], EventArgs.Empty);
                    }
                    else
                    {
                        if (focusDel)
                        {
                            mobileShow.ImageShow = null;
                        }
                    }

                    EnableControls();
                    // Delete is forced off after the recomputation, overriding the state
                    // EnableControls derived from any items still checked.
                    btnDelete.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Starts an inline edit on the focused item. The rename itself happens in
        /// objPicture_LabelEdited once the edit ends.
        /// </summary>
        private void btnRename_Click(object sender, EventArgs e)
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                if (((ndThemeItem)c).IsOnFocus)
                {
                    ((ndThemeItem)c).BeginEdit();
                    break;
                }
            }
        }

        /// <summary>
        /// When a web preview is showing, the theme id is read from the recorded preview link and a
        /// download link built from it is passed to the page's __Download script. Otherwise the
        /// focused device item is applied.
        /// </summary>
        private void btnSetTheme_Click(object sender, EventArgs e)
        {
            if (isImageFromNetWork && currentThemeUrl != string.Empty)
            {
                string themeId = AppCommon.GetRequestValue(currentThemeUrl, "f_id");
                string themeServer = "http://portal.example/Theme/All/Controller.ashx?Action=download&platform=wm&themeflag=1&f_id=" + themeId;
                webBrowser.Document.InvokeScript("__Download", new object[] { themeServer });
            }
            else
            {
                SetTheme();
            }
        }

        /// <summary>
        /// Applies the focused device item. It records the active theme in lastTheme first, so
        /// Cancel can go back to it. When no device is connected, ok stays false and the failure
        /// message is shown.
        /// </summary>
        private void SetTheme()
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                if (((ndThemeItem)c).IsOnFocus)
                {
                    bool ok = false;
                    string themeName = ((ndThemeItem)c).MobilePath;
                    if (Device.Instance.IsConnected)
                    {
                        // lastTheme is overwritten on every attempt, including one that then
                        // fails.
                        lastTheme = getCurrentTheme();
                        WaitForm frmWait = new WaitForm();
                        frmWait.ShowAndSetText(Resource.GetInstance().GetString("Theme.Message.OpenTheme"));
                        ok = WindowsMobile.Theme.SetTheme(themeName);
                        frmWait.Close();
                    }

                    if (ok)
                    {
                        btnCancelTheme.Enabled = true;
                        MessageBox.Show(MyResource.GetString("Theme.Message.ThemeSuccess"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
                    }
                    else
                    {
                        MessageBox.Show(MyResource.GetString("Theme.Message.ThemeFail"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
                    }
                }
            }
        }

        /// <summary>
        /// Copies the local copy of each checked item into the chosen folder, overwriting files of
        /// the same name, then opens that folder in Explorer. Items without a local copy are
        /// skipped. The action buttons stay off during the copy.
        /// </summary>
        private void btnDownload_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog fdlg = new FolderBrowserDialog();
            if (fdlg.ShowDialog() == DialogResult.OK)
            {
                EnableControls(string.Empty);

                string curPath = fdlg.SelectedPath;
                // Makes sure there is a trailing backslash, so file names can be appended to the
                // path directly.
                curPath = curPath.EndsWith("\\") ? curPath : curPath + "\\";
                for (int i = flowLayoutPanel1.Controls.Count - 1; i >= 0; i--)
                {
                    ndThemeItem item = (ndThemeItem)flowLayoutPanel1.Controls[i];
                    if (item.Checked && File.Exists(item.LocalThemePath))
                    {
                        File.Copy(item.LocalThemePath, curPath + Path.GetFileName(item.LocalThemePath), true);
                    }
                }

                EnableControls();

                System.Diagnostics.Process p = new System.Diagnostics.Process();
                //文件夹不带末尾的 \（Mono 把命令行末尾的 \ 当作未完成的转义，打不开）
                System.Diagnostics.ProcessStartInfo pInfo = new System.Diagnostics.ProcessStartInfo("explorer.exe", curPath.TrimEnd('\\'));
                p.StartInfo = pInfo;
                p.Start();
            }
        }
        #endregion
        #region 视图事件处理盒分页管理
        /// <summary>
        /// Read by SelectedPageChanged to choose which tab's view to refresh. The tab handlers set
        /// it.
        /// </summary>
        private int currentTabSelectedIndex = 0;//0:网络上的主题,1:手机上的主题
        /// <summary>
        /// setPicThemeImage also sets isImageFromNetWork, so Set Theme takes the web route while
        /// this tab shows a preview.
        /// </summary>
        private void SelectNetworkTap()
        {
            setPicThemeImage(currentThemeImagePath);
        }

        /// <summary>
        /// When currentSelectTheme is empty, the preview and isImageFromNetWork are left as they
        /// were, and only the buttons are refreshed.
        /// </summary>
        private void SelectLocalTap()
        {
            if (currentSelectTheme != string.Empty)
            {
                LoadLeftPictureBox(currentSelectTheme);
            }

            EnableControls();
        }


        #region 浏览器跳转

        /// <summary>
        /// Two link kinds are caught, matched in lowercase. A preview link downloads its image,
        /// records the link and shows the image. A readfile link downloads and installs the theme.
        /// Both cancel the navigation. Every navigation, cancelled or not, then reads the imei
        /// query value and refreshes the account state from the matching cookie.
        /// </summary>
        private void webBrowser_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            if (e.Url.ToString().ToLower().Contains("?action=preview"))
            {
                // The image is fetched before the link is recorded. btnSetTheme later reads the
                // theme id from currentThemeUrl.
                currentThemeImagePath = loadImages(e.Url.ToString());
                currentThemeUrl = e.Url.ToString();
                setPicThemeImage(currentThemeImagePath);
                e.Cancel = true;
            }

            if (e.Url.ToString().ToLower().Contains("?action=readfile"))
            {
                loadThemeFromWebToPhone(e.Url.ToString(), true);
                e.Cancel = true;
            }

            // This block also runs for the preview and readfile links cancelled above.
            if (e.Url != null && !string.IsNullOrEmpty(e.Url.PathAndQuery))
            {
                string mainQurey = GetQurey(e.Url.PathAndQuery);
                if (!string.IsNullOrEmpty(mainQurey))
                {
                    int length = 1000;
                    StringBuilder sb = new StringBuilder(length);

                    string imei = GetValue(mainQurey, "imei", '&');
                    GetValue(mainQurey, "pcLoginUrl", '&');
                    // Looks up a cookie named by the imei value, with a buffer of 1000 characters.
                    // The cookie text is split on '&', and fields 1, 2 and 3 are read as the login
                    // flag, the nickname and the uid.
                    if (ResourceCookie.InternetGetCookie("http://mobile.example", imei, sb, ref length))
                    {
                        string[] qureyValue = sb.ToString().Split('&');
                        // Example: a cookie of "a=b&islogin=1&nickname=abc&uid=42" gives IsLogin
                        // true, NickName "abc" and Uid "42".
                        Account.IsLogin = qureyValue[1] == "islogin=1";
                        Account.NickName = qureyValue[2].Split('=')[1];
                        Account.Uid = qureyValue[3].Split('=')[1];
                        if (!string.IsNullOrEmpty(Account.Uid))
                        {
                            // Score totals are queried only when a uid was found.
                            Account.TotolScore = ResourceCookie.GetUserInfo("http://portal.example/ScoreGetting.aspx?uid={0}", Account.Uid, "total");
                            Account.Available = ResourceCookie.GetUserInfo("http://portal.example/ScoreGetting.aspx?uid={0}", Account.Uid, "available");
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the text after the first '?', or "" when there is none. Example:
        /// "/p/x.aspx?a=1&amp;b=2" gives "a=1&amp;b=2".
        /// </summary>
        private string GetQurey(string strUrl)
        {
            string result = string.Empty;
            int index = -1;
            if (!string.IsNullOrEmpty(strUrl))
            {
                if ((index = strUrl.IndexOf("?")) != -1)
                {
                    result = strUrl.Substring(index + 1);
                }
            }
            return result;
        }
        /// <summary>
        /// 查询主键前缀键匹配的键值
        /// </summary>
        private string GetValue(string src, string key, char spliter)
        {
            // Splits src on spliter and returns the value of the first trimmed part that starts
            // with key plus "=", ignoring case. Example: "imei=123&x=1" with key "IMEI" gives
            // "123". A part like "imei=" with nothing after it is skipped, and an empty key
            // returns src unchanged.
            if (string.IsNullOrEmpty(src)) { return string.Empty; }
            if (string.IsNullOrEmpty(key)) { return src; }
            foreach (string value in src.Split(spliter))
            {
                if (value.Trim().StartsWith(key + "=", true, null) && value.Trim().Length > key.Length + 1)
                {
                    return value.Trim().Substring(key.Length + 1);
                }
            }
            return string.Empty;
        }

        #endregion

        /// <summary>
        /// e.Cancel is left untouched, so new-window requests go ahead with the browser's default
        /// behavior.
        /// </summary>
        private void webBrowser_NewWindow(object sender, CancelEventArgs e)
        {
        }

        /// <summary>
        /// Downloads the theme package and, if a device is connected, uploads it through AddTheme.
        /// Without a device it returns false with no message. When showMessage is set and the user
        /// answers Yes, the upload (which AddTheme made the focused item) is applied at once.
        /// </summary>
        private bool loadThemeFromWebToPhone(string url, bool showMessage)
        {
            WaitForm frmWait = new WaitForm();
            frmWait.AutoProgress = false;
            frmWait.ShowAndSetText(MyResource.GetString("Theme.Message.DownloadTheme"));
            Application.DoEvents();
            // The download happens before the connection check, so a package may be written to the
            // temp folder even when no device is attached.
            string fp = loadZipPack(url, frmWait);
            if (Device.Instance.IsConnected)
            {
                if (fp != string.Empty)
                {
                    AddTheme(fp);
                }
                frmWait.Close();
                if (fp == string.Empty)
                {
                    MessageBox.Show(MyResource.GetString("Theme.Message.DownloadFail"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return false;
                }
                if (showMessage && DialogResult.Yes == MessageBox.Show(MyResource.GetString("Theme.Message.DownloadSuccess"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1))
                {
                    // Clearing the flag keeps later Set Theme clicks on the device path until
                    // another web preview sets it again.
                    isImageFromNetWork = false;
                    SetTheme();
                }
                return true;
            }
            frmWait.Close();
            return false;
        }

        /// <summary>
        /// Saves the preview to the temp folder under a new GUID name, so previews never overwrite
        /// each other. It returns "" on failure. The wait form is passed in, so the download can
        /// report progress on it.
        /// </summary>
        private string loadImages(string picUrl)
        {
            string picPath = PublicModule.gstrTempFolder + Guid.NewGuid().ToString() + ".jpg";
            WaitForm frmWait = new WaitForm();
            frmWait.AutoProgress = false;
            frmWait.ShowAndSetText(MyResource.GetString("Theme.Message.Waiting"));
            Application.DoEvents();
            valtaTia.Http http = new valtaTia.Http();
            if (http.DownLoadFile(picUrl, picPath, frmWait, false))
            {
                frmWait.Close();
                return picPath;
            }
            frmWait.Close();
            return string.Empty;
        }

        /// <summary>
        /// Takes the file name from the link's f_name value, keeping only its file-name part. While
        /// a device is connected, an empty name or one made only of dots becomes "new Theme.tsk",
        /// and a name without an extension gets ".tsk". Example: "Blue" becomes "Blue.tsk".
        /// </summary>
        private string loadZipPack(string zipUrl, WaitForm frmWait)
        {
            string file_name = Path.GetFileName(AppCommon.GetRequestValue(zipUrl, "f_name"));
            if (file_name.Trim().Trim('.') == string.Empty)
            {
                file_name = string.Empty;
            }
            if (Device.Instance.IsConnected)
            {
                if (file_name.Trim() == string.Empty)
                {
                    file_name = "new Theme.tsk";
                }
                else if (!file_name.Contains("."))
                {
                    file_name += ".tsk";
                }
            }

            string fp = PublicModule.gstrTempFolder + file_name;
            valtaTia.Http http = new valtaTia.Http();
            if (http.DownLoadFile(zipUrl, fp, frmWait, false))
            {
                return fp;
            }
            return string.Empty;

        }

        /// <summary>
        /// True while the preview shows a web image. btnSetTheme reads it to choose between a web
        /// download and applying a device item.
        /// </summary>
        private bool isImageFromNetWork = false;
        /// <summary>
        /// The last intercepted preview link. btnSetTheme reads the theme id from it.
        /// </summary>
        private string currentThemeUrl = string.Empty;
        /// <summary>
        /// Sets the web flag even when the image is missing, and in that case also clears
        /// currentThemeImagePath and the preview.
        /// </summary>
        private void setPicThemeImage(string imgPath)
        {
            isImageFromNetWork = true;
            if (imgPath == string.Empty || !File.Exists(imgPath))
            {
                currentThemeImagePath = string.Empty;
                mobileShow.ImageShow = null;
                return;
            }

            Image img = Image.FromFile(imgPath);
            mobileShow.ImageShow = new Bitmap(img);
            img.Dispose();
        }

        /// <summary>
        /// Finds param in the query, case-insensitively, because the whole query is lowercased
        /// first. The returned value is therefore lowercase, then URL-decoded. Example:
        /// "x?F_ID=Ab%20c&amp;y=1" with "f_id" gives "ab c". A '?' at position 0 counts as no
        /// query.
        /// </summary>
        private string GetRequestValue(string url, string param)
        {
            string result = string.Empty;
            if (!string.IsNullOrEmpty(param))
            {
                param = param.EndsWith("=") ? param : param + "=";
                if (url.IndexOf("?") > 0)
                {
                    url = url.Substring(url.IndexOf("?") + 1).ToLower();
                    if (url.IndexOf(param) >= 0)
                    {
                        url = url.Substring(url.IndexOf(param) + param.Length);
                        if (url.IndexOf("&") >= 0)
                        {
                            result = url.Substring(0, url.IndexOf("&"));
                        }
                        else
                        {
                            result = url;
                        }
                    }
                }
            }
            return System.Web.HttpUtility.UrlDecode(result);
        }

        #endregion
        private void flowLayoutPanel1_MouseClick(object sender, MouseEventArgs e)
        {

            // Clicking an empty area of the list moves keyboard focus onto the panel itself.
            flowLayoutPanel1.Focus();
        }
        #region 全选、不选、反选
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                ((ndThemeItem)c).Checked = true;
            }
        }

        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                ((ndThemeItem)c).Checked = false;
            }
        }

        /// <summary>
        /// Each item's Checked state is flipped on its own, so checked and unchecked items swap.
        /// </summary>
        private void btnReSelect_Click(object sender, EventArgs e)
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                ((ndThemeItem)c).Checked = !((ndThemeItem)c).Checked;
            }
        }
        #endregion
        /// <summary>
        /// 获取手机操作系统类型
        /// </summary>
        private int GetSystemType()
        {
            // Returns the raw OS code. InitControls maps 1 to ppc and 0 to sp and ignores other
            // values.
            return DeviceInformation.Param;
        }

        #region 解压操作
        /// <summary>
        /// 解压程序
        /// </summary>
        private string DeCompression(string filename)
        {
            // Copies the theme to a temp file and runs expand.exe to pull out an image entry with
            // a fixed name. If that entry is absent, it extracts _setup.xml, finds the element
            // whose name attribute is "Source", and extracts the file named by its value
            // attribute. It returns the path of a temp file holding the image, or "" when Run
            // reports an error or anything throws.
            try
            {
                string dllName = "tdywater.001";
                string xmlName = "_setup.xml";
                string thpath = Path.GetTempPath();
                string imgPath = thpath + dllName;
                string xmlPath = thpath + xmlName;
                // GetTempFileName creates both files at once, so imgName and swfName already exist
                // as empty files before anything is copied into them.
                string imgName = Path.GetTempFileName();
                string swfName = Path.GetTempFileName();
                File.Copy(filename, swfName, true);
                // The entries are extracted straight into the system temp folder. Its trailing
                // backslash is trimmed so it does not sit just before the closing quote.
                string cmdline = string.Format("expand \"{0}\" -F:{1} \"{2}\"", swfName, dllName, thpath.TrimEnd('\\'));
                string cmdline_xml = string.Format("expand \"{0}\" -F:{1} \"{2}\"", swfName, xmlName, thpath.TrimEnd('\\'));
                string cmdOut = "";
                //expand.exe 按名称启动：Windows 在 System32 中找到它，别处在 PATH 中找
                Run("expand.exe", cmdline, out cmdOut);
                if (string.IsNullOrEmpty(cmdOut))
                {
                    if (File.Exists(imgPath))
                    {
                        File.Copy(imgPath, imgName, true);
                        File.Delete(imgPath);
                        return imgName;
                    }
                    else
                    {
                        Run("expand.exe", cmdline_xml, out cmdOut);
                        if (string.IsNullOrEmpty(cmdOut))
                        {
                            if (File.Exists(xmlPath))
                            {
                                //分析xml文件，然后再抓取
                                XmlDocument xmldoc = new XmlDocument();
                                // With no resolver, external DTDs and entities named in the
                                // theme's XML are not fetched.
                                xmldoc.XmlResolver = null;
                                xmldoc.LoadXml(File.ReadAllText(xmlPath));
                                XmlElement ele = null;
                                // The search starts at the document's first child. ele stays null
                                // when no element matches, and the null access on the next line
                                // then throws, which the outer catch turns into "".
                                GetXmlNode((XmlElement)xmldoc.FirstChild, "name", "Source", ref ele);
                                // Directory parts of the value are stripped, so the extracted file
                                // is looked for directly in the temp folder.
                                string srcPath = Path.GetFileName(ele.GetAttribute("value"));
                                if (!string.IsNullOrEmpty(srcPath))
                                {
                                    string cmdline_thumpath = string.Format("expand \"{0}\" -F:{1} \"{2}\"", swfName, srcPath, thpath.TrimEnd('\\'));

                                    Run("expand.exe", cmdline_thumpath, out cmdOut);
                                    if (string.IsNullOrEmpty(cmdOut))
                                    {
                                        if (File.Exists(thpath + srcPath))
                                        {
                                            File.Copy(thpath + srcPath, imgName, true);
                                            // Deletion is retried until the file is gone, clearing
                                            // a read-only attribute first, so the next theme's
                                            // extraction does not meet a leftover file.
                                            while (File.Exists(thpath + srcPath))
                                            {
                                                try
                                                {
                                                    FileInfo fi = new FileInfo(thpath + srcPath);
                                                    if (fi.Attributes.ToString().IndexOf("ReadOnly") != -1)
                                                    {
                                                        fi.Attributes = FileAttributes.Normal;
                                                    }
                                                    File.Delete(thpath + srcPath);
                                                }
                                                catch
                                                {
                                                }
                                            }
                                        }
                                    }
                                }
                                return imgName;
                            }
                            else
                                return "";
                        }
                        else
                        {
                            return "";
                        }
                    }
                }
                else
                {
                    return "";
                }
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// Depth-first search. A matching node is stored and its children are not visited, but its
        /// siblings still are, so a later match in document order replaces an earlier one. Every
        /// node reached is cast to XmlElement, so a text or comment child throws, and DeCompression
        /// then returns "".
        /// </summary>
        public static void GetXmlNode(XmlNode rootNode, string name, string attribute, ref XmlElement element)
        {
            if (((XmlElement)rootNode).GetAttribute(name) == attribute)
            {
                element = (XmlElement)rootNode;
                return;
            }
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                GetXmlNode(node, name, attribute, ref element);
            }
        }


        /// <summary>
        /// Starts the program hidden, with both streams redirected, and returns its output.
        /// errorMessage is set only when the process cannot start, throws, or the wait is aborted.
        /// Error text the program itself prints comes back as the result, while errorMessage stays
        /// empty.
        /// </summary>
        public static string Run(string fileName, string arguments, out string errorMessage)
        {
            errorMessage = "";
            using (Process cmdLineProcess = new Process())
            {
                //设置要启动的应用程序
                cmdLineProcess.StartInfo.FileName = fileName;
                cmdLineProcess.StartInfo.Arguments = arguments;
                // Redirecting standard streams requires UseShellExecute to be false.
                cmdLineProcess.StartInfo.UseShellExecute = false;
                cmdLineProcess.StartInfo.CreateNoWindow = true;
                cmdLineProcess.StartInfo.RedirectStandardOutput = true;
                cmdLineProcess.StartInfo.RedirectStandardError = true;
                try
                {
                    //启动可执行文件
                    if (cmdLineProcess.Start())
                    {
                        string result = ReadProcessOutput(cmdLineProcess, fileName, ref errorMessage);
                        return result;
                    }
                    else
                        errorMessage = string.Format("Could not start command line process: {0}", fileName);
                }
                catch (Exception ex) { errorMessage = ex.Message; }
            }
            return "";
        }

        private delegate string StringDelegate();
        /// <summary>
        /// Both streams are drained at the same time on delegate threads, so a full stderr pipe
        /// cannot stall the child process while stdout is being read.
        /// </summary>
        private static string ReadProcessOutput(Process cmdLineProcess, string fileName, ref string errorMessage)
        {
            StringDelegate readOutput = new StringDelegate(cmdLineProcess.StandardOutput.ReadToEnd);
            StringDelegate readError = new StringDelegate(cmdLineProcess.StandardError.ReadToEnd);
            IAsyncResult outputHandle = readOutput.BeginInvoke(null, null);
            IAsyncResult errorHandle = readError.BeginInvoke(null, null);

            // If Thread.CurrentThread.GetApartmentState() is ApartmentState.STA, 
            // WaitAll will throw an exception. Need to wait on each handle instead.
            if (Thread.CurrentThread.GetApartmentState() == ApartmentState.STA)
            {
                // Polls every millisecond until both reads finish.
                while (!outputHandle.IsCompleted || !errorHandle.IsCompleted) { Thread.Sleep(1); }
            }
            else
            {
                if (!WaitHandle.WaitAll(new WaitHandle[] { outputHandle.AsyncWaitHandle, errorHandle.AsyncWaitHandle }))
                {
                    errorMessage = string.Format("Command line aborted: {0}", fileName);
                    return "";
                }
            }
            string output = readOutput.EndInvoke(outputHandle);
            // Blank stdout falls back to the stderr text. When stdout has content, stderr is
            // thrown away.
            if (output.Trim() == "")
            {
                output = readError.EndInvoke(errorHandle);
            }
            // Both streams have ended by now, so waiting for exit only collects the finished
            // process.
            if (!cmdLineProcess.HasExited) { cmdLineProcess.WaitForExit(); }
            return output;
        }

        /// <summary>
        /// Uses the same suffix scheme as AddTheme. Example: if \A\Blue.tsk exists on the device,
        /// it tries \A\Blue_1.tsk, then \A\Blue_2.tsk, until a free name is found.
        /// </summary>
        private string getFileName(string fileName)
        {
            int i = 1;
            string tmp = fileName.Substring(0, fileName.LastIndexOf('\\') + 1) + Path.GetFileNameWithoutExtension(fileName);
            string tmpExt = Path.GetExtension(fileName);
            while (FileDevice.Exists(fileName))
            {
                fileName = tmp + "_" + i + tmpExt;
                i++;
            }
            return fileName;
        }

        #endregion



        private void btn_exit_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Applies the focused item directly, with no connection check and no wait form. A failure
        /// is silent. InitControls hides this button whenever a device is connected.
        /// </summary>
        private void btnSetThemeS60_Click(object sender, EventArgs e)
        {
            foreach (Control c in flowLayoutPanel1.Controls)
            {
                ndThemeItem objPicture = (ndThemeItem)c;
                if (objPicture.IsOnFocus)
                {
                    lastTheme = getCurrentTheme();
                    if (WindowsMobile.Theme.SetTheme(objPicture.MobilePath) == true)
                    {
                        btnCancelTheme.Enabled = true;
                        MessageBox.Show(this, MyResource.GetString("Theme.Info.SucessApply"), MyResource.GetString("Sucessed"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    else
                    {
                        break;
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// Re-applies lastTheme only when it is non-blank and a device is connected. The button is
        /// turned off only after a successful restore, so a failed restore can be tried again.
        /// </summary>
        private void btnCancelTheme_Click(object sender, EventArgs e)
        {
            if (lastTheme.Trim() != string.Empty)
            {
                if (Device.Instance.IsConnected)
                {
                    WaitForm frmWait = new WaitForm();
                    frmWait.ShowAndSetText(Resource.GetInstance().GetString("Theme.Message.RestoreTheme"));
                    if (WindowsMobile.Theme.SetTheme(lastTheme) == true)
                    {
                        frmWait.Close();
                        MessageBox.Show(this, MyResource.GetString("Theme.Message.RestoreLast"), MyResource.GetString("Sucessed"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        btnCancelTheme.Enabled = false;
                    }
                }
            }
        }

        /// <summary>
        /// While the browser reports a positive maximum, the strip shows the connecting text plus
        /// the current URL, along with the progress values. A maximum of zero or less hides the
        /// strip.
        /// </summary>
        private void webBrowser_ProgressChanged(object sender, WebBrowserProgressChangedEventArgs e)
        {
            if (e.MaximumProgress > 0)
            {
                if (e.CurrentProgress >= 0)
                {
                    pnlProgress.Height = 23;
                    pnlProgress.Visible = true;
                    lbl_info.Text = MyResource.GetString("Common.ConnectInternet");
                    if (((WebBrowser)sender).Url != null)
                    {
                        lbl_info.Text += ((WebBrowser)sender).Url.ToString();
                    }
                    prgSingle.Maximum = e.MaximumProgress;
                    prgSingle.Value = e.CurrentProgress;
                }
            }
            else
            {
                pnlProgress.Visible = false;
            }
        }
        #region 方法
        /// <summary>
        /// Export is visible only on the phone tab, because it copies the phone list's checked
        /// items.
        /// </summary>
        private void SelectedPageChanged()
        {
            if (currentTabSelectedIndex == 0)
            {
                btnDownload.Visible = false;
                SelectNetworkTap();
            }
            else if (currentTabSelectedIndex == 1)
            {
                btnDownload.Visible = true;
                SelectLocalTap();
            }
        }

        /// <summary>
        /// The index is set before SelectedPageChanged reads it. Only the browser panel is left
        /// visible.
        /// </summary>
        private void tabNetWork_CheckedChanged(object sender, EventArgs e)
        {
            currentTabSelectedIndex = 0;
            pnlBrowser.Visible = true;
            pnliPhonePaper.Visible = false;
            SelectedPageChanged();

        }

        private void tabMobilePaper_CheckedChanged(object sender, EventArgs e)
        {
            currentTabSelectedIndex = 1;
            pnliPhonePaper.Visible = true;
            pnlBrowser.Visible = false;
            SelectedPageChanged();
        }

        /// <summary>
        /// Rebuilds the window's shape from the background image whenever the form is resized.
        /// </summary>
        private void ThemeForm_Resize(object sender, EventArgs e)
        {
            BitmapRegion.CreateControlRegion(this, base.ndGuiBackground);
        }
        /// <summary>
        /// 检查手机\windows目录下的cusTSK.exe文件
        /// </summary>
        private bool checkCusTsk()
        {
            // If the helper exe is missing on the device, the embedded resource bytes are written
            // to the temp folder and copied into the device's \windows folder. Returns false only
            // when that copy fails; returns true if the file was already there.
            string fileTemp = PublicModule.gstrTempFolder + "cusTSK.exe";
            string fileDest = "\\windows\\cusTSK.exe";
            if (!WindowsMobile.FileDevice.Exists(fileDest))
            {
                //释放cusTSK.exe到临时目录
                System.IO.FileStream fs = new FileStream(fileTemp, FileMode.Create);
                byte[] filebyte = selmevio.iPhone.PcSuite.Properties.Resources.cusTSK;
                fs.Write(filebyte, 0, filebyte.Length);
                fs.Close();
                fs.Dispose();
                if (System.IO.File.Exists(fileTemp))
                {
                    //把cusTSK.exe文件推到手机的\windows目录下面
                    if (fileHelper.CopyToDevice(fileTemp, fileDest))
                    {
                        return true;
                    }
                }
                return false;
            }
            return true;
        }
        #endregion
        #endregion
    }
}
