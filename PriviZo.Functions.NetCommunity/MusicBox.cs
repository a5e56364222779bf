/*
 * A form that shows a web page in an embedded browser, reads a song link from the loaded page, and
 * lets the user fetch that file to a temp folder. From there the file is either copied to a
 * location the user picks or opened in a ringtone editor loaded from a DLL. Both button handlers
 * share tempSavePath. The first click builds a temp path, downloads into it and renames the file
 * from Singer and Title; later clicks find the file on disk and reuse it. Downloads run
 * synchronously through httpClass, which reports progress to webProgress through its
 * ProgressChanged event.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using selmevio.ndWin32;
using PriviZo.SDK.NetServices;
using PriviZo.SDK.Utility;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// Guidebar Application   联网音乐盒
    /// </summary>
    public class MusicBox : ndGuiForm
    {

        #region Control Define

        private System.ComponentModel.IContainer components;
        private PriviZo.Windows.Controls.ndButton btn_minimize;

        private PriviZo.Windows.Controls.ndButton btn_close;

        private PriviZo.Windows.Controls.ndButton btn_exit;

        private PriviZo.Windows.Controls.ndButton ndBtnDownload;

        private PriviZo.Windows.Controls.ndButton ndBtnSetRing;

        /// <summary>
        /// Hosts the page given by Url. Its DocumentCompleted handler is the only place mp3url is
        /// set.
        /// </summary>
        private System.Windows.Forms.WebBrowser myBrowser;
        private Panel pnlContainer;
        /// <summary>
        /// Hidden except while Download runs; httpClass_ProgressChanged moves it.
        /// </summary>
        private PriviZo.Windows.Controls.ndProgressBar webProgress;

        /// <summary>
        /// One HTTP helper per form. Its ProgressChanged event is attached in InitControls, and
        /// Download is its only caller of DownLoadFile.
        /// </summary>
        private valtaTia.Http httpClass = new valtaTia.Http();

        #endregion


        #region 全局属性设置

        /// <summary>
        /// Used only to record history after a successful download. The parameterless constructor
        /// leaves it null, and the catch in Download absorbs the resulting exception.
        /// </summary>
        private ServiceHelper Service;//服务类  
        string Url = string.Empty;
        /// <summary>
        /// Source of every download, so both buttons fetch from an empty address until a page
        /// supplies a link.
        /// </summary>
        string mp3url = string.Empty;
        /// <summary>
        /// Shared by both click handlers. Empty means a new temp name must be built; otherwise it
        /// names the downloaded (possibly renamed) file.
        /// </summary>
        string tempSavePath = string.Empty;

        /// <summary>
        /// Singer and Title build both the renamed temp file and the suggested save name; all three
        /// values go into the history entry.
        /// </summary>
        string Singer = "";
        string Album = "";
        string Title = "";
        #endregion


        /// <summary>
        /// Single resource instance that supplies the localized captions and is handed to the
        /// ringtone editor.
        /// </summary>
        private Resource ndResource = Resource.GetInstance();
        #region 构造函数
        /// <summary>
        /// Leaves Url empty, so InitControls disables both buttons and shows a blank page.
        /// </summary>
        public MusicBox()
        {
            // Creates every control, so the other constructor's field assignments happen after the
            // controls exist.
            InitializeComponent();
        }
        /// <summary>
        /// url is the search page to show. singer, album and title feed the history entry and the
        /// saved file name.
        /// </summary>
        public MusicBox(ServiceHelper service, string url, string singer, string album, string title)
            : this()
        {
            Service = service;
            Url = url;
            Singer = singer;
            Album = album;
            Title = title;
        }

        /// <summary>
        /// 初始化Control
        /// </summary>
        protected override void InitControls()
        {
            base.InitControls();

            // Attached before the Url check, so the handler is in place even when the form opens
            // empty.
            httpClass.ProgressChanged += new valtaTia.Http.ProgressChangedEventHandler(httpClass_ProgressChanged);

            // With no Url there is nothing to fetch, so both buttons stay disabled and the browser
            // shows a blank page.
            if (string.IsNullOrEmpty(Url))
            {
                ndBtnSetRing.Enabled = false;
                ndBtnDownload.Enabled = false;
                myBrowser.Url = new Uri("about:blank");
                return;
            }
            // A malformed Url leaves the browser on its default page instead of failing form
            // initialisation.
            try
            {
                myBrowser.Url = new Uri(Url);
            }
            catch
            { }
        }

        /// <summary>
        /// Replaces the designer's "#" placeholder captions with localized strings; the two
        /// title-bar buttons keep their empty text.
        /// </summary>
        protected override void SetInterface()
        {
            base.SetInterface();
            Text = ndResource.GetString("NetCommunity.MusicBox.Text");
            ndBtnSetRing.ndText = ndResource.GetString("RingtoneMaker.Button.Upload");
            ndBtnDownload.ndText = ndResource.GetString("Common.MenuItem.Download");
            btn_exit.ndText = ndResource.GetString("Common.Button.Exit");
        }



        ///<summary>
        ///执行下载
        ///</summary>
        bool Download(string src, string savePath)
        {
            ndBtnSetRing.Enabled = false;
            ndBtnDownload.Enabled = false;
            webProgress.Visible = true;
            // This call blocks the UI thread until it returns. The buttons are disabled around it
            // so the download cannot start twice.
            bool bRet = httpClass.DownLoadFile(src, savePath);

            // Both buttons are re-enabled after the call whatever their state was beforehand.
            webProgress.Visible = false;
            ndBtnSetRing.Enabled = true;
            ndBtnDownload.Enabled = true;

            try
            {
                // History is written only after a successful download. A failure in the service
                // must not change the returned result.
                if (bRet)
                {
                    Service.AddDownMusicHistory(Title, Singer, Album);
                }
            }
            catch
            { }
            return bRet;
        }


        /// <summary>
        /// The bar tracks bytes directly. For example, Length 1000 and ReceiveLength 250 put the
        /// bar a quarter of the way along.
        /// </summary>
        void httpClass_ProgressChanged(object sender, PriviZo.SDK.Utility.DownLoadEventArgs e)
        {
            // Maximum is set on every event because the total length is only known from the
            // download arguments.
            webProgress.Maximum = e.Length;
            webProgress.Value = e.ReceiveLength;
            // Setting Cancel once the form is disposed asks the download to stop after the window
            // has closed.
            e.Cancel = this.IsDisposed;
        }

        /// <summary>
        /// Does nothing when the path is empty or the file is missing, so a failed rename or a
        /// deleted temp file ends the click silently.
        /// </summary>
        void SetRing(string filePath)
        {
            //ring tone
            if (!string.IsNullOrEmpty(filePath) && File.Exists(filePath))
            {
                // The editor is loaded from RingtoneMaker.dll by name at run time. If loading
                // fails, the result is null and the click does nothing.
                object RingtoneMakerForm = Common2.LoadClass(Folder.DllsFolder + "RingtoneMaker.dll", "RingtoneMaker_Entry", new object[] { ndResource });
                if (RingtoneMakerForm != null)
                {
                    // The button stays disabled while OpenRing runs, which blocks repeated clicks.
                    ndBtnSetRing.Enabled = false;//避免快速点击
                    try
                    {
                        // Any exception from the editor call is swallowed, so the button is always
                        // re-enabled below.
                        Common2.ndCallByName(RingtoneMakerForm, "OpenRing", Common2.enmCallType.CallMethod, new object[] { filePath });
                    }
                    catch
                    { }
                    ndBtnSetRing.Enabled = true;
                }
            }
        }


        void AddToiPod(string filePath)
        {
        }

        ///<summary>
        ///另存为
        ///</summary>
        void SaveToLocal(string tempSavePath, string singer, string album, string title)
        {
            try
            {
                string saveName = "";

                if (!string.IsNullOrEmpty(singer))
                {
                    saveName = singer + "-";
                }

                // The suggested name is "singer-title" plus the extension of the temp file, or
                // just the title when there is no singer.
                saveName += (title + Path.GetExtension(tempSavePath));

                SaveFileDialog sd = new SaveFileDialog();
                sd.Filter = "All Files(*.*)|*.*";
                sd.FileName = saveName;
                if (DialogResult.OK == sd.ShowDialog())
                {
                    // Copies rather than moves, so the temp file stays in place for the next
                    // click, and an existing target is overwritten.
                    File.Copy(tempSavePath, sd.FileName, true);
                }
            }
            catch
            { }
        }

        ///<summary>
        ///设置铃声
        ///</summary>
        private void ndBtnSetRing_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(tempSavePath))
            {
                try
                {
                    tempSavePath = Folder.TempFolder + Path.GetFileName(mp3url);
                }
                catch
                {
                    // This branch runs when mp3url holds characters that Path.GetFileName rejects.
                    // The temp file's unique name is reused with an .mp3 extension.
                    tempSavePath = Folder.TempFolder + Path.GetFileName(Path.GetTempFileName().Replace(".tmp", ".mp3"));
                }

                try
                {
                    // Deleting a leftover file with the same name forces a fresh download, since
                    // the File.Exists check below would otherwise skip it.
                    if (File.Exists(tempSavePath))
                    {
                        File.Delete(tempSavePath);
                    }
                }
                catch
                { }
            }

            // Reached with either a freshly built path or one kept from an earlier click of either
            // button.
            if (!File.Exists(tempSavePath))
            {
                if (Download(mp3url, tempSavePath))
                {
                    // tempSavePath now holds the renamed file. A later click finds it through
                    // File.Exists and reuses it instead of downloading again.
                    tempSavePath = Rename(tempSavePath);
                    SetRing(tempSavePath);
                }
                else
                {
                    // Clearing the path makes the next click build a fresh temp name and delete
                    // any partial file left there.
                    tempSavePath = string.Empty;
                }
            }
            else
            {
                SetRing(tempSavePath);
            }
        }

        /// <summary>
        /// Returns the new path on success and the unchanged path on any failure, so the caller can
        /// always assign the result to tempSavePath.
        /// </summary>
        private string Rename(string path)
        {
            string result = path;

            try
            {
                // This base name is what gets replaced below, so it must be taken from the
                // original path.
                string fileName = Path.GetFileNameWithoutExtension(path);

                // When Singer is empty, Title is used as is and is not passed through
                // GetLegalWinName.
                string nn = Title;
                if (!string.IsNullOrEmpty(Singer))
                {
                    nn = Singer + "_" + nn;
                    // This strips the trailing separator when Title is empty, so "S_" becomes "S".
                    nn = nn.TrimEnd('_');

                    nn = Common.GetLegalWinName(nn);   //避免非法的文件名
                }


                // With both Singer and Title empty, nn is empty and the file keeps its temp name.
                if (!string.IsNullOrEmpty(nn))
                {
                    // Replace swaps every occurrence of the old base name in the full path, folder
                    // part included. For example, with TempFolder "C:\t\", file "a.mp3", Singer
                    // "S" and Title "T", the result is "C:\t\S_T.mp3".
                    result = path.Replace(fileName, nn);

                    try
                    {
                        // Path.GetFileName throws on illegal path characters, so a bad name built
                        // from Singer or Title lands in the catch before File.Move and the
                        // original path is kept.
                        Path.GetFileName(result);//会抛出异常

                        File.Move(path, result);
                        // If the move leaves no file at the new name, the caller keeps the old
                        // path, because tempSavePath must point at a file that exists.
                        if (!File.Exists(result))
                        {
                            result = path;
                        }
                    }
                    catch
                    {
                        result = path;
                    }
                }
            }
            catch
            { }

            return result;
        }

        ///<summary>
        ///下载
        ///</summary>
        private void ndBtnDownload_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(tempSavePath))
            {
                try
                {
                    tempSavePath = Folder.TempFolder + Path.GetFileName(mp3url);
                }
                catch
                {
                    tempSavePath = Folder.TempFolder + Path.GetFileName(Path.GetTempFileName().Replace(".tmp", ".mp3"));
                }


                try
                {
                    if (File.Exists(tempSavePath))
                    {
                        File.Delete(tempSavePath);
                    }
                }
                catch
                { }
            }

            // A missing file means either a fresh path or a reused file deleted since the last
            // click, and both cases download again.
            if (!File.Exists(tempSavePath))
            {
                if (Download(mp3url, tempSavePath))
                {
                    tempSavePath = Rename(tempSavePath);
                    SaveToLocal(tempSavePath, Singer, Album, Title);
                }
                else
                {
                    tempSavePath = string.Empty;
                }
            }
            else
            {
                SaveToLocal(tempSavePath, Singer, Album, Title);
            }
        }

        ///<summary>
        ///查询完成
        ///</summary>
        private void myBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                // Removing the handler before adding it keeps one handler per document when
                // DocumentCompleted fires more than once, for example with frames.
                myBrowser.Document.Window.Error -= Window_Error;
                myBrowser.Document.Window.Error += Window_Error;

                HtmlElement a = myBrowser.Document.GetElementById("song_url");
                if (a != null)
                {
                    // mp3url stays empty until a loaded page contains an element with id
                    // "song_url". The buttons then download from whatever href that element holds.
                    mp3url = a.GetAttribute("href");

                    ndBtnSetRing.Enabled = ndBtnSetRing.Enabled = true;
                }

                // Clearing OuterHtml removes the "aw_div" element and its contents from the page.
                a = myBrowser.Document.GetElementById("aw_div");
                if (null != a)
                {
                    a.OuterHtml = "";
                }

                // The "plus_div" element's click is cancelled and its content replaced with a red
                // notice text.
                a = myBrowser.Document.GetElementById("plus_div");
                if (null != a)
                {
                    a.SetAttribute("onclick", "return false");
                    a.InnerHtml = "<font color='red' size=3>该歌曲来源百度自动搜索结果</font>";
                }

            }
            catch
            { }
        }

        void Window_Error(object sender, HtmlElementErrorEventArgs e)
        {
            // Marking script errors as handled stops the browser from showing its own error
            // dialogs for the page.
            e.Handled = true;
        }

        #endregion

        #region 组件设计器生成的代码
        /// <summary>
        /// Disposes the designer container when present, then lets the base form release the
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The browser fills pnlContainer above the progress bar docked at its
        /// bottom. The only event handlers wired here are the two action-button clicks and the
        /// browser's DocumentCompleted.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MusicBox));
            this.btn_minimize = new PriviZo.Windows.Controls.ndButton();
            this.btn_close = new PriviZo.Windows.Controls.ndButton();
            this.btn_exit = new PriviZo.Windows.Controls.ndButton();
            this.ndBtnDownload = new PriviZo.Windows.Controls.ndButton();
            this.ndBtnSetRing = new PriviZo.Windows.Controls.ndButton();
            this.myBrowser = new System.Windows.Forms.WebBrowser();
            this.pnlContainer = new System.Windows.Forms.Panel();
            this.webProgress = new PriviZo.Windows.Controls.ndProgressBar();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnDownload)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnSetRing)).BeginInit();
            this.pnlContainer.SuspendLayout();
            this.SuspendLayout();
            // 
            // btn_minimize
            // 
            this.btn_minimize.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_minimize.BackColor = System.Drawing.Color.Transparent;
            this.btn_minimize.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_minimize.Location = new System.Drawing.Point(407, 8);
            this.btn_minimize.Name = "btn_minimize";
            this.btn_minimize.ndAutoSize = false;
            this.btn_minimize.ndIconHoldPlace = true;
            this.btn_minimize.ndIconImage = null;
            this.btn_minimize.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_minimize.ndIconMore = false;
            this.btn_minimize.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.minimize_d;
            this.btn_minimize.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.minimize_h;
            this.btn_minimize.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.minimize;
            this.btn_minimize.ndShowToolTipOnButton = false;
            this.btn_minimize.ndSplit = "3,3,3,3";
            this.btn_minimize.ndText = "";
            this.btn_minimize.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_minimize.ndTextColor = System.Drawing.Color.White;
            this.btn_minimize.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_minimize.ndToolTip = "";
            this.btn_minimize.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btn_minimize.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btn_minimize.Size = new System.Drawing.Size(21, 21);
            this.btn_minimize.TabIndex = 9;
            this.btn_minimize.TabStop = false;
            // 
            // btn_close
            // 
            this.btn_close.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_close.BackColor = System.Drawing.Color.Transparent;
            this.btn_close.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_close.Location = new System.Drawing.Point(431, 8);
            this.btn_close.Name = "btn_close";
            this.btn_close.ndAutoSize = false;
            this.btn_close.ndIconHoldPlace = true;
            this.btn_close.ndIconImage = null;
            this.btn_close.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_close.ndIconMore = false;
            this.btn_close.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.close_d;
            this.btn_close.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.close_h;
            this.btn_close.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.close;
            this.btn_close.ndShowToolTipOnButton = false;
            this.btn_close.ndSplit = "3,3,3,3";
            this.btn_close.ndText = "";
            this.btn_close.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_close.ndTextColor = System.Drawing.Color.White;
            this.btn_close.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_close.ndToolTip = "";
            this.btn_close.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btn_close.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btn_close.Size = new System.Drawing.Size(21, 21);
            this.btn_close.TabIndex = 8;
            this.btn_close.TabStop = false;
            // 
            // btn_exit
            // 
            this.btn_exit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_exit.BackColor = System.Drawing.Color.Transparent;
            this.btn_exit.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_exit.Location = new System.Drawing.Point(371, 604);
            this.btn_exit.Name = "btn_exit";
            this.btn_exit.ndAutoSize = false;
            this.btn_exit.ndIconHoldPlace = true;
            this.btn_exit.ndIconImage = null;
            this.btn_exit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndIconMore = false;
            this.btn_exit.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_d;
            this.btn_exit.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_h;
            this.btn_exit.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn;
            this.btn_exit.ndShowToolTipOnButton = false;
            this.btn_exit.ndSplit = "3,3,3,3";
            this.btn_exit.ndText = "#关闭";
            this.btn_exit.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndTextColor = System.Drawing.Color.White;
            this.btn_exit.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_exit.ndToolTip = "";
            this.btn_exit.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btn_exit.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btn_exit.Size = new System.Drawing.Size(73, 26);
            this.btn_exit.TabIndex = 7;
            this.btn_exit.TabStop = false;
            // 
            // ndBtnDownload
            // 
            this.ndBtnDownload.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ndBtnDownload.BackColor = System.Drawing.Color.Transparent;
            this.ndBtnDownload.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnDownload.Location = new System.Drawing.Point(292, 604);
            this.ndBtnDownload.Name = "ndBtnDownload";
            this.ndBtnDownload.ndAutoSize = false;
            this.ndBtnDownload.ndIconHoldPlace = true;
            this.ndBtnDownload.ndIconImage = null;
            this.ndBtnDownload.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnDownload.ndIconMore = false;
            this.ndBtnDownload.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_d;
            this.ndBtnDownload.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_h;
            this.ndBtnDownload.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn;
            this.ndBtnDownload.ndShowToolTipOnButton = false;
            this.ndBtnDownload.ndSplit = "3,3,3,3";
            this.ndBtnDownload.ndText = "#下载";
            this.ndBtnDownload.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnDownload.ndTextColor = System.Drawing.Color.White;
            this.ndBtnDownload.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnDownload.ndToolTip = "";
            this.ndBtnDownload.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.ndBtnDownload.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.ndBtnDownload.Size = new System.Drawing.Size(73, 26);
            this.ndBtnDownload.TabIndex = 10;
            this.ndBtnDownload.TabStop = false;
            this.ndBtnDownload.Click += new System.EventHandler(this.ndBtnDownload_Click);
            // 
            // ndBtnSetRing
            // 
            this.ndBtnSetRing.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ndBtnSetRing.BackColor = System.Drawing.Color.Transparent;
            this.ndBtnSetRing.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnSetRing.Location = new System.Drawing.Point(191, 604);
            this.ndBtnSetRing.Name = "ndBtnSetRing";
            this.ndBtnSetRing.ndAutoSize = false;
            this.ndBtnSetRing.ndIconHoldPlace = true;
            this.ndBtnSetRing.ndIconImage = null;
            this.ndBtnSetRing.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnSetRing.ndIconMore = false;
            this.ndBtnSetRing.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_d;
            this.ndBtnSetRing.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_h;
            this.ndBtnSetRing.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn;
            this.ndBtnSetRing.ndShowToolTipOnButton = false;
            this.ndBtnSetRing.ndSplit = "3,3,3,3";
            this.ndBtnSetRing.ndText = "#上传铃声";
            this.ndBtnSetRing.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnSetRing.ndTextColor = System.Drawing.Color.White;
            this.ndBtnSetRing.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnSetRing.ndToolTip = "";
            this.ndBtnSetRing.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.ndBtnSetRing.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.ndBtnSetRing.Size = new System.Drawing.Size(95, 26);
            this.ndBtnSetRing.TabIndex = 11;
            this.ndBtnSetRing.TabStop = false;
            this.ndBtnSetRing.Click += new System.EventHandler(this.ndBtnSetRing_Click);
            // 
            // myBrowser
            // 
            this.myBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.myBrowser.IsWebBrowserContextMenuEnabled = false;
            this.myBrowser.Location = new System.Drawing.Point(0, 0);
            this.myBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.myBrowser.Name = "myBrowser";
            this.myBrowser.Size = new System.Drawing.Size(425, 509);
            this.myBrowser.TabIndex = 12;
            this.myBrowser.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.myBrowser_DocumentCompleted);
            // 
            // pnlContainer
            // 
            this.pnlContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pnlContainer.BackColor = System.Drawing.Color.White;
            this.pnlContainer.Controls.Add(this.myBrowser);
            this.pnlContainer.Controls.Add(this.webProgress);
            this.pnlContainer.Location = new System.Drawing.Point(19, 58);
            this.pnlContainer.Name = "pnlContainer";
            this.pnlContainer.Size = new System.Drawing.Size(425, 529);
            this.pnlContainer.TabIndex = 13;
            // 
            // webProgress
            // 
            this.webProgress.BackColor = System.Drawing.Color.Transparent;
            this.webProgress.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.webProgress.Location = new System.Drawing.Point(0, 509);
            this.webProgress.Maximum = ((long)(100));
            this.webProgress.Minimum = ((long)(0));
            this.webProgress.Name = "webProgress";
            this.webProgress.Size = new System.Drawing.Size(425, 20);
            this.webProgress.StateText = "";
            this.webProgress.StateTextTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.webProgress.TabIndex = 13;
            this.webProgress.Value = ((long)(0));
            this.webProgress.Visible = false;
            // 
            // MusicBox
            // 
            this.ClientSize = new System.Drawing.Size(460, 640);
            this.Controls.Add(this.pnlContainer);
            this.Controls.Add(this.ndBtnSetRing);
            this.Controls.Add(this.ndBtnDownload);
            this.Controls.Add(this.btn_minimize);
            this.Controls.Add(this.btn_close);
            this.Controls.Add(this.btn_exit);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(160, 115);
            this.Name = "MusicBox";
            this.ndGuiBackground = global::PriviZo.Functions.NetCommunity.Properties.Resources.background_white;
            this.ndSplit = "140,60,20,55";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnDownload)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnSetRing)).EndInit();
            this.pnlContainer.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
