/*
 * Installs an application package on a connected mobile device and shows the progress in one
 * window. The constructor calls InstallFile, which picks a path by extension: a CAB is downloaded
 * first if it has a valid URL, copied to the device and then started with an INSTALLAPP command,
 * while a zip or rar is extracted to a temp folder and copied into a device folder the user picks.
 * All download and copy work runs on worker threads, and every handler they raise re-enters on the
 * UI thread through Invoke or BeginInvoke before it touches controls. Once a CAB is on the device,
 * SocketMessage events switch among three overlapping panels (progress, select, delete), and each
 * button or radio press goes back to the device through WritePassInfo on its own thread. The
 * shared thisWork phase decides whether FormClosing asks, refuses or just cleans up, and
 * ShowWindow tells AutoShow whether setup was aborted.
 */
using System;
using System.Windows.Forms;
using System.IO;
using WindowsMobile;
using selmevio.ndWin32;
using WindowsComputer;

namespace WindowsCommon
{
    public partial class InstallForm : selmevio.ndWin32.GuiBaseForm
    {

        /// <summary>
        /// Shared by both copy paths. Its CopyEvent and CopyFinishEvent subscriptions are added for
        /// each copy and removed after it, and removed again in InstallForm_FormClosing, which also
        /// sets CopyCancel.
        /// </summary>
        WindowsMobile.FileHelper filehelper = new WindowsMobile.FileHelper();

        #region 控制器
        /// <summary>
        /// Set in InstallRAR before the copy thread starts. CopyRARToDevice uses it as the copy
        /// target and as the prefix of the device paths it deletes after a failed copy.
        /// </summary>
        private string m_destPath = string.Empty;//PDA目标路径
        /// <summary>
        /// Cleared when setup in the constructor aborts: a missing file, a cancelled mode dialog or
        /// a cancelled folder dialog. AutoShow then returns false without showing the form.
        /// </summary>
        private bool ShowWindow = true; //是否显示窗口
        #endregion

        /// <summary>
        /// Base text of the finish button. The countdown is appended to it, giving for example
        /// "(4)".
        /// </summary>
        private string succeedText = Resource.GetInstance().GetString("ExchName.Info.Finish"); //完成按钮
        /// <summary>
        /// Countdown for the finish button. The constructor shows it as 5, and each timer tick
        /// lowers it by one. Ticks one to five take it from 5 to 0, and the sixth tick stops the
        /// timer and sends IDOK, about six seconds after the button appears.
        /// </summary>
        private int remainder = 5;  //剩余秒数

        /// <summary>
        /// Written from worker threads and from the UI thread, and read by InstallForm_FormClosing.
        /// It starts as CopyFile, so closing before any worker has changed it still asks for
        /// confirmation.
        /// </summary>
        private WindowsWork thisWork = WindowsWork.CopyFile;

        /// <summary>
        /// FormClosing has cases only for DownLoad, CopyFile and Install, so Close, which MyClose
        /// sets, lets the form close without any prompt.
        /// </summary>
        enum WindowsWork
        {
            DownLoad,
            CopyFile,
            Install,
            Close
        }

        /// <summary>
        /// 安装界面
        /// </summary>
        /// <param name="appInfo"></param>
        public InstallForm(AppFileItem appInfo)
        {
            // All setup is in Constructor, so any install work starts as soon as the form is
            // constructed, before AutoShow is called.
            Constructor(appInfo);
        }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="appInfo"></param>
        private void Constructor(AppFileItem appInfo)
        {
            // Must run first, because SetInterface, InstallFile and the text update below all use
            // the designer controls.
            InitializeComponent();

            // Closes the form when the device disconnects. InstallForm_FormClosing removes this
            // subscription.
            Device.Instance.Disconnect += new InactiveHandler(Instance_Disconnect);

            this.SetInterface();
            // Preset so that a modal AutoShow reports success unless InstallForm_FormClosing
            // changes it to Cancel.
            this.DialogResult = DialogResult.OK;
            // Any mode or folder dialogs appear here, and worker threads may already be running
            // before the form itself is shown.
            this.InstallFile(appInfo);
            // Replaces the plain finish text set by SetInterface with the starting countdown, for
            // example "(5)" when remainder is 5.
            this.btnSucceed.Text = succeedText + "(" + remainder.ToString() + ")";
        }

        /// <summary>
        /// Goes through MyClose, which moves the call to the UI thread if the disconnect is raised
        /// on another thread.
        /// </summary>
        private void Instance_Disconnect()
        {
            MyClose();
        }
        
        /// <summary>
        /// 设抹控件
        /// </summary>
        private void SetInterface()
        {
            // InstallForm_Resize shapes the window region from this image, so it must be set
            // before that call at the end of this method.
            this.ndGuiBackground = ResourceDll.ResourceDll.GetInstance().GetImage("background_white_small");

            this.Text = Resource.GetInstance().GetString("Applications.Label.Install");
            this.btnCancel.Text = Resource.GetInstance().GetString("Appointment.Button.Cancel");
            this.btnInstall.Text = Resource.GetInstance().GetString("Application.Button.Install");
            this.btnOK.Text = Resource.GetInstance().GetString("Common.Button.OK");
            this.btnSelectCancel.Text = Resource.GetInstance().GetString("Appointment.Button.Cancel");
            this.btnSucceed.Text = Resource.GetInstance().GetString("ExchName.Info.Finish");
            this.Label1.Text = Resource.GetInstance().GetString("Application.Label.CheckPhone");
            this.LabelMessage.Text = Resource.GetInstance().GetString("Applications.Label.Installing");           
            this.LabelSelectMessage.Text = Resource.GetInstance().GetString("Application.Label.SelectMessage");

            // Called directly with null arguments, since the handler ignores them. It applies the
            // region of the newly loaded background.
            this.InstallForm_Resize(null, null);
        }

        /// <summary>
        /// 是否显示窗口
        /// </summary>
        /// <param name="blockmode">阻塞模式</param>
        /// <returns>成功显示窗口返回true,手机没有连接或点击了取消按钮false</returns>
        public bool AutoShow(bool blockmode)
        {
            // false here means setup was aborted in the constructor, so nothing is shown.
            if (ShowWindow)
            {
                if (blockmode)
                {
                    // Modal mode: true only if DialogResult is still OK when the dialog closes.
                    // FormClosing sets Cancel when the user confirms aborting a download or a
                    // copy.
                    if (DialogResult.OK == this.ShowDialog())
                        return true;
                    else
                        return false;
                }
                else
                {
                    // Non-blocking mode returns true at once, whatever the install later does.
                    this.Show();
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        ///检查文件, RAR解压缩,
        /// </summary>
        /// <param name="appInfo">安装文件</param>
        private void InstallFile(AppFileItem appInfo)
        {
            // Goes on if the local file exists or the item has a valid URL to download. Ext is
            // matched both with and without a leading dot. An unlisted extension starts no work
            // but leaves ShowWindow true.
            if (System.IO.File.Exists(appInfo.FilePath) || appInfo.UrlCorrect)
            {
                switch (appInfo.Ext)
                {
                    case "cab":
                    case ".cab":
                        this.InstallCab(appInfo);
                        break;
                    case "rar":
                    case "zip":
                    case ".rar":
                    case ".zip":
                        this.InstallRAR(appInfo);
                        break;
                    default:
                        break;
                }
            }
            else
            {
                // Cleared before the message box so a later AutoShow does not show an idle form.
                this.ShowWindow = false;
                MessageBox.Show(Resource.GetInstance().GetString("Application.Message.FileNotExist"), 
                    Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 安装CAB文件
        /// </summary>
        /// <param name="appInfo"></param>
        private void InstallCab(AppFileItem appInfo)
        {
            #region 显示安装方式
            // When the config asks for it, the install mode is chosen first. Cancelling that
            // dialog aborts the whole install.
            if (Config.DisplayInstallMode)
            {
                InstallModeSelectForm modeSelect = new InstallModeSelectForm();
                // The title uses the first non-empty value of Name, AppName and FileName.
                string sTemp = string.Empty;
                if (string.IsNullOrEmpty(sTemp)) 
                    sTemp = appInfo.Name;
                if (string.IsNullOrEmpty(sTemp)) 
                    sTemp = appInfo.AppName;
                if (string.IsNullOrEmpty(sTemp)) 
                    sTemp = appInfo.FileName;
                modeSelect.SetTitle(string.Format(Resource.GetInstance().GetString("Application.Message.SelectMode"), sTemp));
                if (DialogResult.OK != modeSelect.ShowDialog())
                {
                    ShowWindow = false;
                    return;
                }
            }
            #endregion

            // With a valid URL the CAB is downloaded first on a worker thread, and
            // down_DownLoadFinish then starts the copy thread. Without one, the local file is
            // copied at once.
            if (appInfo.UrlCorrect)
            {
                DownLoad down = new DownLoad();
                down.DownLoadProgress += new EventHandler<DownLoadProgressEventArgs>(down_DownLoadProgress);
                down.DownLoadFinish += new EventHandler<DownLoadFinishEventArges>(down_DownLoadFinish);
                // The progress and finish handlers read appInfo back from the sender's Tag.
                down.Tag = appInfo;
                down.Address = appInfo.URL;
                // The download is saved to FilePath, which CopyCABToDevice later reads as its
                // source.
                down.FileName = appInfo.FilePath;
                System.Threading.Thread th = new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(ThreadDownload));
                th.Start(down);
            }
            else
            {
                System.Threading.Thread th = new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(CopyCABToDevice));
                th.Start(appInfo);
            }
        }

        /// <summary>
        /// /安装RAR文件
        /// </summary>
        /// <param name="appInfo"></param>
        private void InstallRAR(AppFileItem appInfo)
        {
            // The folder browser starts at the device root.
            DeviceFolderBrowserDialog folder = new DeviceFolderBrowserDialog("\\", Resource.GetInstance().GetString("MobileFolderBrowserDialog.Mobile"));
            folder.Text = string.Format(Resource.GetInstance().GetString("Application.Message.InstallPath"), appInfo.FileName);
            // Cancelling the folder choice aborts the install, just as cancelling the mode dialog
            // does for a CAB.
            if (System.Windows.Forms.DialogResult.OK != folder.ShowDialog())
            {
                this.ShowWindow = false;
                return;
            }
            this.m_destPath = folder.SelectedPath;
            System.Threading.Thread th = new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(CopyRARToDevice));
            th.Start(appInfo);
        }

        #region down
        private void ThreadDownload(object obj)
        {
            DownLoad down = obj as DownLoad;
            // Sets the download phase so that closing now asks whether to abort the download.
            thisWork = WindowsWork.DownLoad;
            // The download runs on this worker thread, so its progress and finish events arrive
            // off the UI thread.
            down.DownLoadFile();
        }

        private delegate void DownLoadFinishDelegate(object sender, DownLoadFinishEventArges e);
        void down_DownLoadFinish(object sender, DownLoadFinishEventArges e)
        {
            // BeginInvoke posts the call to the UI thread without waiting, so the download thread
            // is not blocked.
            if (this.InvokeRequired)
            {
                DownLoadFinishDelegate downloadFinish = new DownLoadFinishDelegate(down_DownLoadFinish);
                this.BeginInvoke(downloadFinish, new object[] { sender, e });
                return;
            }

            AppFileItem appInfo = (sender as DownLoad).Tag as AppFileItem;
            //驱动线程
            System.Threading.Thread th = new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(CopyCABToDevice));
            // The copy gets its own thread instead of running on the UI thread this handler now
            // runs on.
            th.Start(appInfo);
        }

        private delegate void DownLoadProgressDelegate(object sender, DownLoadProgressEventArgs e);
        void down_DownLoadProgress(object sender, DownLoadProgressEventArgs e)
        {
            // BeginInvoke is used here for the same reason as in down_DownLoadFinish.
            if (this.InvokeRequired)
            {
                DownLoadProgressDelegate downloadProgress = new DownLoadProgressDelegate(down_DownLoadProgress);
                this.BeginInvoke(downloadProgress, new object[] { sender, e });
                return;
            }

            AppFileItem appInfo = (sender as DownLoad).Tag as AppFileItem;
            string info = string.Format(Resource.GetInstance().GetString("Application.Message.DownLoading ") + "{0}...", appInfo.FileName);
            this.LabelMessage.Text = info;
            // Maximum and Minimum are set before Value, because Value must fall inside the range.
            // For example, a TotalSize of 2048 and a UseSize of 512 fill a quarter of the bar.
            this.ProgressBar.Maximum = (int)e.TotalSize;
            this.ProgressBar.Minimum = 0;
            this.ProgressBar.Value = (int)e.UseSize;
        }
        #endregion

        #region 复制CAB文件
        private void CopyCABToDevice(object obj)
        {
            // Copy phase: closing now asks whether to cancel.
            this.thisWork = WindowsWork.CopyFile;
            AppFileItem appInfo = obj as AppFileItem;

            string sourFile = appInfo.FilePath;

            // Subscribed before the copy starts, so the first progress callback already updates
            // the bar.
            filehelper.CopyEvent += new CopyHandler(file_CopyEvent);    //复制需要对话框的跳转
            // The default target is the device root plus the file name, for example C:\apps\x.cab
            // goes to \x.cab.
            string destFile = @"\" + Path.GetFileName(sourFile);
            // A missing source is reported as an error, which also closes the form, unless the
            // helper reports that the copy was stopped manually.
            if (!System.IO.File.Exists(sourFile))
            {
                if (!this.filehelper.Manuallystop)
                    CopyError(Resource.GetInstance().GetString("Application.Message.Layoff"));
                return;
            }
            FileInfo fi = new FileInfo(sourFile);
            // The length in whole kilobytes is compared with CardFreeSize. When it is smaller, the
            // file goes to the root of the storage card instead. For example, a 300,000-byte file
            // gives 292.
            if (fi.Length / 1024 < DeviceInformation.CardFreeSize)
                destFile = DirectoryDevice.UnifiedPath(DeviceInformation.CardName) + Path.GetFileName(sourFile);
            System.Windows.Forms.Application.DoEvents();
            if (filehelper.CopyToDevice(sourFile, destFile))
            {
                // From here on, closing while connected is refused until the device asks for the
                // close.
                thisWork = WindowsWork.Install;
                #region 接收安装信息 => 操作主界面
                // The device's install dialogs are mirrored only after the copy has succeeded.
                // InstallForm_FormClosing removes these four subscriptions.
                SocketMessage.Instance.DisplayInstallProgress += new SocketMessage.InstallProgressDelegate(recvMsg_DisplayInstallProgress);
                SocketMessage.Instance.DisplayInstallSelect += new SocketMessage.InstallSelectDelegate(recvMsg_DisplayInstallSelect);
                SocketMessage.Instance.DisplayInstallDelete += new SocketMessage.InstallDeleteDelegate(recvMsg_DisplayInstallDelete);
                SocketMessage.Instance.DisplayInstallClose += new SocketMessage.InstallCloseDelegate(recvMsg_DisplayInstallClose);
                #endregion

                #region 向设备发送安装命令
                // The install name is read from the local CAB file, not from the copy on the
                // device.
                WindowsComputer.Cabinet cab = new WindowsComputer.Cabinet(appInfo.FilePath);
                string cabNm = cab.InstallName;
                // The payload is built by position, so the order and number of these writes make
                // up the request format sent with INSTALLAPP.
                ByteWriter w = new ByteWriter();
                w.Write(destFile);                      //文件名
                w.Write("");
                w.Write(Config.AutoInstall);     //自动安装
                w.Write(appInfo.ID);                    //ID
                w.Write(appInfo.Name);
                w.Write(appInfo.Identifier);
                w.Write(cabNm);                              //cab名称
                w.Write(appInfo.Version);                //版本唯一值
                w.Write(appInfo.Param);
                w.Write(appInfo.UpdateTime);
                // This call waits for the reply. A null or empty reply is not checked further, and
                // no error is shown.
                byte[] result = Device.Instance.Command.Invoke(Function.INSTALLAPP, w.Buffer);
                if (result != null && result.Length > 0)
                {
                    ByteReader r = new ByteReader(ref result);
                    // A first Int32 of zero means the device refused. That shows NotInstall and
                    // closes the form through CopyError.
                    bool bResult = (r.ReadInt32() == 0 ? false : true);
                    if (!bResult)
                        CopyError(Resource.GetInstance().GetString("Application.Message.NotInstall"));
                }
                #endregion
            }
            else
            {
                // A failed copy is reported unless it was stopped manually.
                if (!this.filehelper.Manuallystop)
                    CopyError(Resource.GetInstance().GetString("Application.Message.Layoff"));
            }
            destFile = null;
            filehelper.CopyEvent -= new CopyHandler(file_CopyEvent);
        }
        #endregion

        #region 解压缩
        private void CopyRARToDevice(object obj)
        {
            // Archive path: CopyFinishEvent, not the device's socket messages, ends this install.
            AppFileItem appInfo = obj as AppFileItem;
            string sourFile = appInfo.FilePath;

            // The extension is lowercased so that, for example, ".ZIP" matches the cases below.
            string ext = Path.GetExtension(sourFile).ToLower();
            // Path.GetTempFileName supplies a unique name. Only its file name is reused as a
            // folder under ComputerFolder.Temp, for example "tmp1A2B.tmp" becomes Temp +
            // "tmp1A2B.tmp\".
            string tmpPath = ComputerFolder.Temp + Path.GetFileName(Path.GetTempFileName()) + @"\";

            // A leftover folder with the same name is removed so extraction starts empty.
            if(Directory.Exists(tmpPath))
            {
                Directory.Delete(tmpPath, true);
            }                

            bool result = false;
            switch (ext)
            {
                case "zip":
                case ".zip":
                    result = Win32.UnZip(tmpPath, sourFile);
                    break;
                case "rar":
                case ".rar":
                    result = Win32.UnRAR(tmpPath, sourFile);
                    break;
                // Any other extension returns without an error message.
                default:
                    return;
            }

            if (result)
            {
                #region 复制RAR文件
                // Makes sure the folder exists before the copy, even if extraction created none.
                if (!Directory.Exists(tmpPath))
                    Directory.CreateDirectory(tmpPath);
                filehelper.CopyEvent += new CopyHandler(file_CopyEvent);    //复制需要对话框的跳转
                // On this path file_CopyFinishEvent closes the form and reports success.
                filehelper.CopyFinishEvent += new CopyFinishHandler(file_CopyFinishEvent);
                System.Windows.Forms.Application.DoEvents();
                // The whole temp folder content is copied into the chosen device folder.
                if (!filehelper.CopyToDevice(tmpPath, this.m_destPath))
                {
                    if (!this.filehelper.Manuallystop)
                        CopyError(Resource.GetInstance().GetString("Application.Message.Layoff"));
                    // After a failed copy, the device paths of every top-level extracted file and
                    // folder are deleted; folders get a trailing backslash. For example,
                    // m_destPath "\Docs\" and a file a.txt give "\Docs\a.txt".
                    StringCollection listDel = new StringCollection();
                    foreach (string file in Directory.GetFiles(tmpPath))
                    {
                        listDel.Add(this.m_destPath + Path.GetFileName(file.TrimEnd('\\')));
                    }
                    foreach (string dir in Directory.GetDirectories(tmpPath))
                    {
                        listDel.Add(this.m_destPath + Path.GetFileName(dir.TrimEnd('\\')) + @"\");
                    }
                    FileHelper.Delete(listDel);
                }
                // Failing to remove the temp folder is only logged to the console, so the install
                // result does not depend on it.
                try
                {
                    Directory.Delete(tmpPath, true);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.Message);
                }
                filehelper.CopyEvent -= new CopyHandler(file_CopyEvent);    //复制需要对话框的跳转
                filehelper.CopyFinishEvent -= new CopyFinishHandler(file_CopyFinishEvent);
                #endregion
            }
            else
            {
                // Extraction failed, so the error is shown and the form closes.
                CopyError(Resource.GetInstance().GetString("Application.Message.InstallFail"));
            }
        }
        #endregion

        private delegate void MyCloseDelegate();
        private void MyClose()
        {
            // Invoke waits, so the worker thread resumes only after the form has started closing.
            if (this.InvokeRequired)
            {
                this.Invoke(new MyCloseDelegate(MyClose));
                return;
            }
            // Set before Close so that InstallForm_FormClosing skips every prompt and refusal,
            // even during the Install phase.
            this.thisWork = WindowsWork.Close;
            this.Close();
        }

        #region 复制文件事件  ==> 操作进度条
        public delegate void CopyErrorDelegate(string value);
        /// <summary>
        /// Shows the message and then closes the form, on the UI thread.
        /// </summary>
        private void CopyError(string value)
        {
            if (this.InvokeRequired)
            {
                CopyErrorDelegate error = new CopyErrorDelegate(CopyError);
                this.Invoke(error, new object[] { value });
                return;
            }
            else
            {
                // When the form's Tag is the string "myclose", the error is dropped and the form
                // is not closed here.
                if (this.Tag != null && this.Tag as string == "myclose") //取消时不报错
                    return;
            }
            MessageBox.Show(value, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            this.MyClose();
        }

        public delegate void CopyFinishEventDelegate(object sender, CopyFinishEventArgs e);
        private void file_CopyFinishEvent(object sender, CopyFinishEventArgs e)
        {
            if (this.InvokeRequired)
            {
                CopyFinishEventDelegate error = new CopyFinishEventDelegate(file_CopyFinishEvent);
                this.Invoke(error, new object[] { sender, e });
                return;
            }
            // Closes first (phase Close, so no prompt) and then shows the success message.
            MyClose();
            MessageBox.Show(Resource.GetInstance().GetString("Application.Message.InstallSuccess"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public delegate void CopyEventDelegate(object sender, CopyEventArgs e);
        private void file_CopyEvent(object sender, CopyEventArgs e)
        {
            if (this.InvokeRequired)
            {
                CopyEventDelegate error = new CopyEventDelegate(file_CopyEvent);
                this.Invoke(error, new object[] { sender, e });
                return;
            }
            // Each progress callback names the file being copied.
            this.LabelMessage.Text = string.Format(Resource.GetInstance().GetString("Application.Message.Copying"), Path.GetFileName(e.CopySourceFileName));
            // The range is set before Value, as in down_DownLoadProgress.
            this.ProgressBar.Maximum = (int)e.TotalSize;
            this.ProgressBar.Minimum = 0;
            this.ProgressBar.Value = (int)e.UseSize;
            // Lets the UI repaint between copy callbacks.
            System.Windows.Forms.Application.DoEvents();
        }
        #endregion



        /// <summary>
        /// 安装主界面显示窗体
        /// </summary>
        /// <param name="e">从Ｃ＃端中得到</param>
        public void SetCtrl(InstallSelectInfo e)
        {

            #region control

            // Fills the select panel from a device message. The first line of text is always set,
            // and its visibility follows iTypeMessage.
            this.LabelCheck(LabelSelectMessage, e.iTypeMessage, e.strMessage);

            // The second message is appended on a new line only when Compare with 1 holds for its
            // type.
            if (InstallClass.Compare(e.iTypeMessage2, 1))
            {
                LabelSelectMessage.Text = LabelSelectMessage.Text + "\r\n" + e.strMessage2;
            }

            // The handlers are detached while RadioCheck sets Checked, so these programmatic
            // checks send no selection back to the device. They are attached again below.
            this.RadioButton1.CheckedChanged -= new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton2.CheckedChanged -= new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton3.CheckedChanged -= new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton4.CheckedChanged -= new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton5.CheckedChanged -= new EventHandler(RadioButton_CheckedChanged);

            this.RadioCheck(RadioButton1, e.iTypeRadio1, e.strRadio1);
            this.RadioCheck(RadioButton2, e.iTypeRadio2, e.strRadio2);
            this.RadioCheck(RadioButton3, e.iTypeRadio3, e.strRadio3);
            this.RadioCheck(RadioButton4, e.iTypeRadio4, e.strRadio4);
            this.RadioCheck(RadioButton5, e.iTypeRadio5, e.strRadio5);

            this.RadioButton1.CheckedChanged += new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton2.CheckedChanged += new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton3.CheckedChanged += new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton4.CheckedChanged += new EventHandler(RadioButton_CheckedChanged);
            this.RadioButton5.CheckedChanged += new EventHandler(RadioButton_CheckedChanged);

            //标签
            if (InstallClass.Compare(e.iTypeNeedSize, 1) | InstallClass.Compare(e.iTypeNeedSize, 1))
            {
                // The needed and available sizes appear on two lines.
                LabelSize.Text = e.strNeedSize + "\r\n" + e.strAvaiSize;
                LabelSize.Visible = true;
            }
            else
            {
                LabelSize.Visible = false;
            }
            #endregion
        }

        /// <summary>
        /// 显示安装进行中界面控制
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private delegate void RecvInstallProgressDelegate(object sender, InstallProgressInfo e);
        /// <summary>
        /// Mirrors the device's progress screen.
        /// </summary>
        private void recvMsg_DisplayInstallProgress(object sender, InstallProgressInfo e)
        {
            if (this.InvokeRequired)
            {
                RecvInstallProgressDelegate error = new RecvInstallProgressDelegate(recvMsg_DisplayInstallProgress);
                this.Invoke(error, new object[] { sender, e });
                return;
            }
            else
            {
                // Only one of the three overlapping panels is visible at a time; this switches to
                // the progress panel.
                if (!this.ProgressPanel.Visible)
                {
                    this.ProgressPanel.Visible = true;
                    this.DeletePanel.Visible = false;
                    this.SelectPanel.Visible = false;
                }
                //标签
                LabelMessage.Text = e.strMessage;

                // Extra messages are appended after a blank line, and only when their type passes
                // the same Compare-with-1 test.
                if (InstallClass.Compare(e.iTypeMessage2, 1))
                {
                    LabelMessage.Text = LabelMessage.Text + "\r\n\r\n" + e.strMessage2;
                }

                if (InstallClass.Compare(e.iTypeMessage3, 1))
                {
                    LabelMessage.Text = LabelMessage.Text + "\r\n\r\n" + e.strMessage3;
                }

                //进度条
                ProgressBar.Visible = InstallClass.Compare(e.iTypeProgress, 1);
                // With the bar hidden, the finish button is shown. Its VisibleChanged handler
                // starts the countdown timer.
                if ((ProgressBar.Visible == false) && (btnSucceed.Visible==false))
                {
                    btnSucceed.Visible = true;
                }
                
                // The values are applied only when they are consistent. For example, min 0, max
                // 100 and value 120 leave the bar unchanged.
                if ((e.iMin <= e.iMax) & (e.iValue >= e.iMin) & (e.iValue <= e.iMax))
                {
                    ProgressBar.Maximum = e.iMax;
                    ProgressBar.Minimum = e.iMin;
                    ProgressBar.Value = e.iValue;
                }
                // btnSucceed_Click and time_Tick read hWnd from this Tag, so they need a progress
                // message to have arrived first.
                this.ProgressPanel.Tag = e;
            }


        }

        /// <summary>
        /// 安装提示选择界面控制
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private delegate void RecvInstallSelectDelegate(object sender, InstallSelectInfo e);
        /// <summary>
        /// Mirrors the device's screen for choosing where to install.
        /// </summary>
        private void recvMsg_DisplayInstallSelect(object sender, InstallSelectInfo e)
        {
            if (this.InvokeRequired)
            {
                RecvInstallSelectDelegate error = new RecvInstallSelectDelegate(recvMsg_DisplayInstallSelect);
                this.Invoke(error, new object[] { sender, e });
                return;
            }
            else
            {
                if (!this.SelectPanel.Visible)
                {
                    this.SelectPanel.Visible = true;
                    this.ProgressPanel.Visible = false;
                    this.DeletePanel.Visible = false;
                }

                // btnInstall, btnSelectCancel and the radio handler read hWnd from this Tag.
                this.SelectPanel.Tag = e;
                SetCtrl(e);
            }

        }

        /// <summary>
        /// 安装确认是否删除界面控制
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private delegate void RecvInstallDeleteDelegate(object sender, InstallDeleteInfo e);
        /// <summary>
        /// Mirrors the device's delete-confirmation screen, with its button texts taken from the
        /// message.
        /// </summary>
        private void recvMsg_DisplayInstallDelete(object sender, InstallDeleteInfo e)
        {
            if (this.InvokeRequired)
            {
                RecvInstallDeleteDelegate error = new RecvInstallDeleteDelegate(recvMsg_DisplayInstallDelete);
                this.Invoke(error, new object[] { sender, e });
                return;
            }
            else
            {
                if (!this.DeletePanel.Visible)
                {
                    this.DeletePanel.Visible = true;
                    this.SelectPanel.Visible = false;
                    this.ProgressPanel.Visible = false;
                }
                LabelDeleteMessage.Text = e.strMessage;
                btnOK.Text = e.strOK;
                btnCancel.Text = e.strCancel;

                // btnOK_Click and btnCancel_Click read hWnd from this Tag.
                this.DeletePanel.Tag = e;
            }

        }

        /// <summary>
        /// 安装关闭界面事务
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private delegate void RecvInstallCloseDelegate(object sender, bool e);
        /// <summary>
        /// The bool argument is not read.
        /// </summary>
        private void recvMsg_DisplayInstallClose(object sender, bool e)
        {
            if (this.InvokeRequired)
            {
                RecvInstallCloseDelegate error = new RecvInstallCloseDelegate(recvMsg_DisplayInstallClose);
                this.Invoke(error, new object[] { sender, e });
                return;
            }
            else
            {
                // MyClose sets the Close phase first, so the Install-phase refusal in FormClosing
                // does not block this device-requested close.
                MyClose();
                this.DialogResult = DialogResult.OK;
            }
        }

        /// <param name="dwType">操作类型</param>
        /// <param name="hWnd">安装的窗体句柄</param>
        /// <param name="dwCtrlID">按钮ID</param>
        /// <param name="dwDWORD">Check项</param>
        private void WritePassInfo(installType dwType, int hWnd, buttonID dwCtrlID, int dwDWORD)
        {
            // Packs the reply and sends it on a new thread, so a button click does not wait for
            // the device.
            PassInfo pass = new PassInfo();
            pass.dwType = (int)dwType;
            pass.hWnd = hWnd;
            pass.dwID = (int)dwCtrlID;
            pass.dwDWORD = dwDWORD;
            System.Threading.Thread th = new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(SendPassInfo));
            th.Start(pass);
        }

        /// <summary>
        /// Runs on a worker thread. Exceptions are swallowed, because an unhandled exception on a
        /// worker thread would end the process.
        /// </summary>
        void SendPassInfo(object obj)
        {
            try
            {
                PassInfo pass = obj as PassInfo;
                AppDevice.CheckInstall((AppDevice.CheckType)pass.dwType, pass.hWnd, pass.dwID, pass.dwDWORD);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// 安装按钮
        /// </summary>
        enum buttonID
        {
            /// <summary>
            /// 1, 6 and 7 are the Win32 dialog command IDs for OK, Yes and No.
            /// </summary>
            IDOK = 1,
            IDYES = 6,
            IDNO = 7,
            IDINSTALL = 15626,
            IDINSTALLCANCEL = 15627,
        }
        /// <summary>
        /// Command is used for button presses, and Select for radio choices.
        /// </summary>
        enum installType
        {
            Command = 1,
            Select = 4
        }
        private void btnSucceed_Click(object sender, EventArgs e)
        {
            // Sends the same IDOK that time_Tick sends when the countdown runs out.
            this.WritePassInfo(installType.Command, ((InstallProgressInfo)this.ProgressPanel.Tag).hWnd, buttonID.IDOK, 0);
        }
        private void btnInstall_Click(object sender, EventArgs e)
        {
            this.WritePassInfo(installType.Command, ((InstallSelectInfo)this.SelectPanel.Tag).hWnd, buttonID.IDINSTALL, 0);
        }

        private void btnSelectCancel_Click(object sender, EventArgs e)
        {
            this.WritePassInfo(installType.Command, ((InstallSelectInfo)this.SelectPanel.Tag).hWnd, buttonID.IDINSTALLCANCEL, 0);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.WritePassInfo(installType.Command, ((InstallDeleteInfo)this.DeletePanel.Tag).hWnd, buttonID.IDYES, 0);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.WritePassInfo(installType.Command, ((InstallDeleteInfo)this.DeletePanel.Tag).hWnd, buttonID.IDNO, 0);
        }

        private void RadioButton_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton raSender = sender as RadioButton;
            // The button that becomes unchecked also raises this event. Only the newly checked one
            // sends a choice.
            if (raSender.Checked)
            {
                // WritePassInfo returns as soon as its thread starts, so the buttons are disabled
                // only briefly.
                this.RadioButton1.Enabled = false;
                this.RadioButton2.Enabled = false;
                this.RadioButton3.Enabled = false;
                this.RadioButton4.Enabled = false;
                this.RadioButton5.Enabled = false;

                // Tags "1" to "5" give 15650 to 15654, which are sent as the control ID with
                // dwDWORD 0. For example, Tag "3" gives 15652.
                int dwDWORD = 15649 + Convert.ToInt32(raSender.Tag);

                this.WritePassInfo(installType.Select, ((InstallSelectInfo)this.SelectPanel.Tag).hWnd, (buttonID)dwDWORD,0);

                this.RadioButton1.Enabled = true;
                this.RadioButton2.Enabled = true;
                this.RadioButton3.Enabled = true;
                this.RadioButton4.Enabled = true;
                this.RadioButton5.Enabled = true;
            }
        }

        private void InstallForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            
            // Prompts happen only while the device is connected. A disconnected device goes
            // straight to cleanup.
            if (Device.Instance.IsConnected)
            {
                switch (this.thisWork)
                {
                    case WindowsWork.DownLoad:
                        if (DialogResult.OK != MessageBox.Show(Resource.GetInstance().GetString("Application.Message.IsAbord"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question))
                        {
                            // Answering anything but OK keeps the form open and the download
                            // running.
                            e.Cancel = true;
                            return;
                        }
                        // Cancel makes a modal AutoShow return false.
                        this.DialogResult = DialogResult.Cancel;
                        break;
                    case WindowsWork.CopyFile:
                        if (DialogResult.OK != MessageBox.Show(Resource.GetInstance().GetString("Application.Message.IsCancel"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question))
                        {
                            e.Cancel = true;
                            return;
                        }
                        this.DialogResult = DialogResult.Cancel;
                        break;
                    // While the device is installing, closing is always refused. Only MyClose,
                    // which changes the phase first, gets past this.
                    case WindowsWork.Install:
                        MessageBox.Show(Resource.GetInstance().GetString("Application.Message.NotStop"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                        e.Cancel = true;
                        return;
                }

            }

            filehelper.CopyEvent -= new CopyHandler(file_CopyEvent);
            filehelper.CopyFinishEvent -= new CopyFinishHandler(file_CopyFinishEvent);
            // Device is a shared instance too; a closed form must not be closed again.
            Device.Instance.Disconnect -= new InactiveHandler(Instance_Disconnect);

            filehelper.CopyCancel = true;

            // These are removed on every close, including archive installs that never subscribed
            // to them.
            SocketMessage.Instance.DisplayInstallProgress -= new SocketMessage.InstallProgressDelegate(recvMsg_DisplayInstallProgress);
            SocketMessage.Instance.DisplayInstallSelect -= new SocketMessage.InstallSelectDelegate(recvMsg_DisplayInstallSelect);
            SocketMessage.Instance.DisplayInstallDelete -= new SocketMessage.InstallDeleteDelegate(recvMsg_DisplayInstallDelete);
            SocketMessage.Instance.DisplayInstallClose -= new SocketMessage.InstallCloseDelegate(recvMsg_DisplayInstallClose);


        }

        /// <summary>
        /// The text is always set, and the label is shown only when Compare with 1 holds for iType.
        /// </summary>
        private void LabelCheck(Label sender, int iType, string strText)
        {
            sender.Text = strText;
            if (InstallClass.Compare(iType, 1))
            {
                sender.Visible = true;
            }
            else
            {
                sender.Visible = false;
            }
        }

        /// <summary>
        /// Visibility follows Compare with 1 and Checked follows Compare with 2, tested separately.
        /// </summary>
        private void RadioCheck(RadioButton sender, int iType, string strText)
        {
            sender.Text = strText;
            if (InstallClass.Compare(iType, 1))
            {
                sender.Visible = true;
            }
            else
            {
                sender.Visible = false;
            }


            if (InstallClass.Compare(iType, 2))
            {
                sender.Checked = true;
            }
            else
            {
                sender.Checked = false;
            }
        }

        /// <summary>
        /// Each time the finish button becomes visible, a new timer starts.
        /// </summary>
        private void btnSucceed_VisibleChanged(object sender, EventArgs e)
        {
            Button btnSucceed = sender as Button;

            if (btnSucceed.Visible)
            {
                // A Windows Forms timer ticks on the UI thread, so time_Tick can update the button
                // directly.
                Timer time = new Timer();
                time.Tick += new EventHandler(time_Tick);
                time.Interval = 1000;
                time.Start();
            }
        }

        private void time_Tick(object sender, EventArgs e)
        {
            // When the count reaches 0, the next tick stops the timer and sends IDOK for the user.
            if (remainder <= 0)
            {
                Timer time = sender as Timer;
                time.Stop();

                this.WritePassInfo(installType.Command, ((InstallProgressInfo)this.ProgressPanel.Tag).hWnd, buttonID.IDOK, 0);
            }
            else
            {
                remainder--;
                btnSucceed.Text = succeedText + "(" + remainder.ToString() + ")";
            }
        }



        private void InstallForm_Resize(object sender, EventArgs e)
        {
            // The window region is rebuilt from the background bitmap after the background changes
            // and on every resize.
            BitmapRegion.CreateControlRegion(this, this.ndGuiBackground);
        }
    }
}
