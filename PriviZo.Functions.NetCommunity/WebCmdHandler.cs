/*
 * Watches a temporary share folder for small command files, turns each one into a query-style
 * command string and runs the matching action on the UI thread. A background thread started by
 * StartWatch scans the folder once a second. It reads each recent ".i" or ".w" file, deletes it,
 * strips the URL scheme prefix and decodes the text. It then marshals the command through the
 * ISynchronizeInvoke given to the constructor into InvokeFunction, which picks a handler by the
 * "at" value. Most handlers log in with the "s" token, then activate or load a form, or start a
 * download through DownloadManagerForm whose completion callback finishes the work. The folders,
 * helpers and service instance are fields shared by every handler.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Drawing;
using System.Web;

using selmevio.ndWin32;
using PriviZo.SDK.Utility;
using PriviZo.SDK.NetServices;
using WindowsMobile;
using WindowsCommon;

using System.Net;
using System.IO;

using System.Windows.Forms;
using Common = PriviZo.SDK.Utility.Common;

namespace PriviZo.Functions.NetCommunity
{
    public class WebCmdHandler
    {
        /// <summary>
        /// Matches InvokeFunction(object) so the command can be passed to BeginInvoke as a
        /// one-element argument array.
        /// </summary>
        private delegate void ThreadInvokeDelegate(object obj);
        /// <summary>
        /// Only StartWatch assigns this field, and only StopWatch reads it to abort the thread.
        /// </summary>
        private Thread cmdWatcher;
        /// <summary>
        /// HandleWebCmd checks this flag at the top of each pass, so clearing it ends the loop
        /// after the current pass and its one-second sleep.
        /// </summary>
        private bool isWatching=false;

        /// <summary>
        /// The watcher scans every file in this folder; the trailing backslash lets file names be
        /// appended directly.
        /// </summary>
        private string ShareFilePath = Path.GetTempPath().TrimEnd('\\') + "\\91Share\\";
        /// <summary>
        /// Every download lands here under a timestamped or source-derived name before it is used,
        /// moved or copied elsewhere.
        /// </summary>
        private string DownloadTempFolder = Folder.TempFolder.TrimEnd('\\') + "\\DownloadTempFolder\\";
        /// <summary>
        /// Handlers show forms and message boxes, so commands are run on the thread that owns this
        /// object rather than on the watcher thread.
        /// </summary>
        private ISynchronizeInvoke syncer;

        /// <summary>
        /// Passed to plug-in form constructors and used for every localized message string.
        /// </summary>
        private Resource ndResource = selmevio.ndWin32.Resource.GetInstance();
        private FileHelper fileHelper = new FileHelper();
        private ServiceHelper Service = new ServiceHelper();
        /// <summary>
        /// The syncer must not be null: HandleWebCmd reads InvokeRequired on it as soon as a
        /// command arrives.
        /// </summary>
        public WebCmdHandler(ISynchronizeInvoke syncer)
        {
            this.syncer = syncer;
        }

        /// <summary>
        /// Both folders are checked on every call, even when a watcher is already running; the flag
        /// keeps a second thread from being started.
        /// </summary>
        public void StartWatch()
        {
            Folder.CheckFolder(ShareFilePath);
            Folder.CheckFolder(DownloadTempFolder);
            if (!isWatching)
            {
                try
                {
                    // The flag is set before the thread starts so the loop's first condition check
                    // sees true and does not exit at once.
                    isWatching = true;
                    cmdWatcher = new Thread(new ThreadStart(HandleWebCmd));
                    // A background thread does not keep the process alive when the forms close.
                    cmdWatcher.IsBackground = true;
                    cmdWatcher.Start();
                }
                catch { }
            }
        }

        /// <summary>
        /// Clears the flag, then waits half a second so the loop can notice it; the loop may still
        /// be in its one-second sleep at that point.
        /// </summary>
        public void StopWatch()
        {
            isWatching = false;
            Thread.Sleep(500);
            try
            {
                // A thread inside Thread.Sleep reports WaitSleepJoin, not Running, so in that case
                // Abort is skipped and the loop ends on its next flag check.
                if (cmdWatcher != null && cmdWatcher.ThreadState == ThreadState.Running)
                {
                    cmdWatcher.Abort();
                }
            }
            catch { }
        }
        /// <summary>
        /// Runs on the watcher thread and never touches the UI directly; every command is handed to
        /// InvokeFunction, so at most one command is dispatched per file.
        /// </summary>
        private void HandleWebCmd()
        {
            while (isWatching)
            {
                try
                {
                    string[] files = Directory.GetFiles(ShareFilePath);
                    foreach (String file in files)
                    {
                        // Files with any other extension are neither read nor deleted.
                        if (Path.GetExtension(file) == ".i" || Path.GetExtension(file) == ".w")
                        {
                            string cmd = "";
                            try
                            {
                                FileInfo fi = new FileInfo(file);
                                // Files more than ten minutes old are not read, so cmd stays empty
                                // and the file is only deleted; for example, a file created at
                                // 10:00 and first seen at 10:11 is discarded.
                                if (fi.CreationTime.AddMinutes(10) > DateTime.Now)
                                {
                                    using (StreamReader reader = fi.OpenText())
                                    {
                                        cmd = reader.ReadToEnd();
                                    }
                                }
                            }
                            catch { }
                            // The delete runs whether or not reading succeeded, so a file is
                            // handled once; if the delete throws, the outer catch abandons the
                            // rest of this pass and the file is retried a second later.
                            File.Delete(file);

                            if (!string.IsNullOrEmpty(cmd))
                            {
                                try
                                {
                                    // Removes the scheme prefix and any trailing slashes, so a
                                    // file holding the prefix followed by "at=04&s=abc/" becomes
                                    // "at=04&s=abc" before decoding.
                                    cmd = cmd.Replace("91mobile://", "").TrimEnd('/');
                                    cmd = NetUtility.FromWebUrlString2(cmd);
                                    if (!string.IsNullOrEmpty(cmd))
                                    {
                                        // BeginInvoke queues the call and returns, so the loop
                                        // moves to the next file without waiting for the handler
                                        // to finish.
                                        if (syncer.InvokeRequired)
                                        {
                                            syncer.BeginInvoke(new ThreadInvokeDelegate(InvokeFunction), new object[] { cmd });
                                        }
                                        else
                                        {
                                            InvokeFunction(cmd);
                                        }
                                    }
                                }
                                catch { }
                            }
                        }
                    }
                }
                catch { }

                // One-second poll interval between folder scans.
                Thread.Sleep(1000);
            }
        }

        /// <summary>
        /// Appends a block with the time, message, source and stack trace to err.log in the
        /// application folder; unlike the string overload it has no try block, so I/O errors reach
        /// the caller.
        /// </summary>
        private void Log(Exception e)
        {
            using (StreamWriter sw = new StreamWriter(Folder.AppFolder + "\\err.log", true))
            {
                sw.WriteLine(string.Format("---------- {0} ----------", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")));
                sw.WriteLine(e.Message);
                sw.WriteLine(e.Source);
                sw.WriteLine(e.StackTrace);
                sw.WriteLine("---------- ---------- ----------");
                sw.Flush();
            }
        }

        #region CommandInvokers
        /// <summary>
        /// Maps a character to a position in a 62-symbol alphabet: 'a'..'z' give 1..26, '0'..'9'
        /// give 27..36, 'A'..'Z' give 37..62, and anything else gives -1. For example, 'a' (97)
        /// gives 1, '0' (48) gives 27 and 'A' (65) gives 37.
        /// </summary>
        private int GetCharCode(char ch)
        {
            int ret = -1;
            if (ch >= 97 && ch <= 122)
            {
                ret = ch - 96;
            }
            else if (ch >= 48 && ch <= 57)
            {
                ret = ch - 21;
            }
            else if (ch >= 65 && ch <= 90)
            {
                ret = ch - 28;
            }
            else
            {
                ret = -1;
            }
            return ret;
        }

        /// <summary>
        /// Inverse of GetCharCode: 1..26 give lowercase letters, 27..36 give digits and 37..62 give
        /// uppercase letters. Any other position yields a space; for example, 27 + 21 = 48 gives
        /// '0'.
        /// </summary>
        private char GetChar(int pos)
        {
            char ret = ' ';
            if (pos >= 1 && pos <= 26)
            {
                ret = (char)(pos + 96);
            }
            else if (pos >= 27 && pos <= 36)
            {
                ret = (char)(pos + 21);
            }
            else if (pos >= 37 && pos <= 62)
            {
                ret = (char)(pos + 28);
            }
            return ret;
        }

        //编码算法
        private string FetchUrl(string url)
        {
            // Downloads a page, cuts out the text assigned to F in a script and undoes a character
            // shift over the 62-symbol alphabet to produce a URL. Any network, parsing or decoding
            // failure yields an empty string, which DoDownLoadMusic treats as "nothing to
            // download".
            string ret = string.Empty;
            try
            {
                string content = "";

                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                // Reads the response with the system's default ANSI code page, not with the
                // encoding the server declares.
                using (StreamReader responseReader = new StreamReader(response.GetResponseStream(), Encoding.Default))
                {
                    content = responseReader.ReadToEnd();
                }

                // Adding 7 skips the six characters of "var F=" plus one more (the opening
                // delimiter). When the marker is missing, IndexOf returns -1 and index becomes 6,
                // which the check below treats as not found.
                int index = content.IndexOf("var F=") + 7;
                // Subtracting 1 drops the closing delimiter before ",H="; a missing marker gives
                // -1 - 1 = -2, which is also tested below.
                int index2 = content.IndexOf(",H=", index) - 1;

                if (index != 6 && index2 != -2)
                {
                    content = content.Substring(index, index2 - index);

                    StringBuilder sb = new StringBuilder();
                    // The shift is chosen so that the first character always decodes to position
                    // 8, which is 'h'.
                    int a = 8;
                    int pos = GetCharCode(content[0]);
                    if (pos != -1)
                    {
                        // Worked example: if the first character is 'k' (11), len is 8 - 11 = -3.
                        // Then 'k' becomes 'h', and 'c' (3) gives 0, which wraps to 62 + 0 = 62,
                        // 'Z'.
                        int len = a - pos;
                        int posn = -1;
                        foreach (char ch in content.ToCharArray())
                        {
                            posn = GetCharCode(ch);

                            if (posn != -1)
                            {
                                // Negative results wrap around the 62-symbol alphabet. A positive
                                // overflow past 62 is not wrapped, so GetChar turns it into a
                                // space.
                                if (posn + len < 0)
                                {
                                    sb.Append(GetChar(62 + posn + len));
                                }
                                else
                                {
                                    sb.Append(GetChar(posn + len));
                                }
                            }
                            else
                            {
                                // Characters outside the alphabet, such as ':', '/' and '.', are
                                // copied through unchanged.
                                sb.Append(ch);
                            }
                        }
                        ret = sb.ToString();
                    }
                }
            }
            catch { }
            return ret;
        }

        #endregion

        #region Invoke Functions By Command

        /// <summary>
        /// Runs on the UI thread and dispatches on the lowercased "at" value. "05" and "21" both
        /// set the wallpaper, while "10" and "11" both run the flash-memo export; unknown codes do
        /// nothing. Exceptions from any handler are swallowed here.
        /// </summary>
        private void InvokeFunction(object cmd)
        {
            try
            {
                // A non-string argument is treated as an empty command.
                string command = cmd as string ?? string.Empty;
                string at = NetUtility.GetQueryValue(command, "at");
                switch (at.ToLower())
                {
                    case "04":
                        DoUploadPic(command);
                        break;
                    case "05":
                        DoSetWallPaper(command);
                        break;
                    case "06":
                        DoDownToAlbum(command);
                        break;
                    case "02":
                        DoListenMusic(command);
                        break;
                    case "03":
                        DoDownloadMusic(command);
                        break;
                    case "01":
                        DoDownBook(command);
                        break;
                    case "07":
                        DoExportCalendar(command);
                        break;
                    case "08":
                        DoImportCalendar(command);
                        break;
                    case "09":
                        DoImportFlashMemo(command);
                        break;
                    case "10":
                        DoExportFlashMemo(command);
                        break;
                    case "11":
                        DoExportFlashMemo(command);
                        break;
                    case "21":
                        DoSetWallPaper(command);
                        break;
                    case "22":
                        DoDownloadRings(command);
                        break;
                    case "23":
                        DoDownloadTheme(command);
                        break;
                }

                // Lets pending window messages, such as painting for forms a handler has just
                // shown, be processed before the queued call returns.
                Application.DoEvents();
            }
            catch { }
        }

        /// <summary>
        /// Reuses an open form whose runtime type name is PhotoForm, bringing it to the front, or
        /// else loads that type from Photos.dll and shows it. It then calls LoginService with the
        /// "s" value.
        /// </summary>
        private void DoUploadPic(string url)
        {
            string target = NetUtility.GetQueryValue(url, "s");
            string autoUp = NetUtility.GetQueryValue(url, "notice");

            object form = null;
            foreach (Form f in Application.OpenForms)
            {
                if (f.GetType().Name == "PhotoForm")
                {
                    f.Activate();
                    form = f;
                    break;
                }
            }

            if (form == null)
            {
                form = Common2.LoadClass(Folder.DllsFolder + "Photos.dll", "PhotoForm", new object[] { ndResource });
                Common2.ndCallByName(form, "Show", Common2.enmCallType.Method);
            }

            if (form != null)
            {
                // The second argument is true whenever "notice" has any non-empty value, whatever
                // that value is.
                Common2.ndCallByName(form, "LoginService", Common2.enmCallType.Method, new object[] { target, (!string.IsNullOrEmpty(autoUp)) });
            }
        }

        // 壁纸
        private void DoSetWallPaper(string url)
        {
            // The whole command is URL-decoded before its query values are read, unlike the music
            // handlers, which parse the raw string.
            url = HttpUtility.UrlDecode(url);

            string tempSavePath = DownloadTempFolder + DateTime.Now.ToString("yyyyMMddHHmmss") + ".jpg";
            string src = NetUtility.GetQueryValue(url, "src");
            // Falls back to "fullsrc" when "src" is absent or empty.
            if (string.IsNullOrEmpty(src))
            {
                src = NetUtility.GetQueryValue(url, "fullsrc");
            }

            // The callback runs when the download ends; only a successful download continues. The
            // image is loaded from the saved file and handed to the plug-in's setWallpaper with a
            // null first argument.
            DownloadManagerForm.GetInstance().NewDownload(src, tempSavePath, delegate(DownloadStates state, string srcPath, string savePath, long useTime)
            {
                if (state == DownloadStates.Successful)
                {
                    Image img = Common.GetImageFormFile(savePath);
                    if (img != null)
                    {
                        object wp = Common2.LoadClass(Folder.DllsFolder + "Wallpaper.dll", "Wallpaper_Entry", new object[]{ndResource});
                        if (wp != null)
                        {
                            Common2.ndCallByName(wp, "setWallpaper", Common2.enmCallType.Method, new object[] { null, img });
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Downloads one image and, once it succeeds, hands it to the PhotoForm plug-in's
        /// UpdaLoadFiles as a one-item list. The form is found or loaded in the same way as in
        /// DoUploadPic.
        /// </summary>
        private void DoDownToAlbum(string url)
        {
            url = HttpUtility.UrlDecode(url);

            string tempSavePath = DownloadTempFolder + DateTime.Now.ToString("yyyyMMddHHmmss") + ".jpg";
            string src = NetUtility.GetQueryValue(url, "src");

            DownloadManagerForm.GetInstance().NewDownload(src, tempSavePath, delegate(DownloadStates state, string srcPath, string savePath, long useTime)
            {
                if (state == DownloadStates.Successful)
                {
                    List<string> paths = new List<string>();
                    paths.Add(savePath);

                    object form = null;
                    foreach (Form f in Application.OpenForms)
                    {
                        if (f.GetType().Name == "PhotoForm")
                        {
                            f.Activate();
                            form = f;
                            break;
                        }
                    }

                    if (form == null)
                    {
                        form = Common2.LoadClass(Folder.DllsFolder + "Photos.dll", "PhotoForm", new object[] { ndResource });
                        Common2.ndCallByName(form, "Show", Common2.enmCallType.Method);
                    }

                    if (form != null)
                    {
                        Common2.ndCallByName(form, "UpdaLoadFiles", Common2.enmCallType.Method, new object[] { true, paths });
                    }
                }
            });
        }

        //	流媒体播放音乐
        private void DoListenMusic(string url)
        {
            try
            {
                // The music address is taken as the raw text between "&u=" and "&s=" rather than
                // through GetQueryValue, so any '&' inside it survives. For example,
                // "at=02&u=x?q={NE}&s=t&i=A@B@C" gives "x?q={NE}".
                int index = url.IndexOf("&u=");
                int index2 = url.IndexOf("&s=");
                string musicUrl = "";
                string Singer = "";
                string Album = "";
                string Title = "";

                if (index != -1 && index2 != -1 && index < index2)
                {
                    musicUrl = url.Substring(index + 3, index2 - index - 3);
                    string token = NetUtility.GetQueryValue(url, "s");
                    string musicinfo = NetUtility.GetQueryValue(url, "i");
                    // The "i" value must split on '@' into exactly singer, album and title; any
                    // other count makes the handler do nothing.
                    string[] infos = musicinfo.Split(new char[] { '@' });
                    if (infos != null && infos.Length == 3)
                    {
                        Singer = infos[0];
                        Album = infos[1];
                        Title = infos[2];
                        // "{N}" is replaced with the raw title; "{NE}", "{SE}" and "{AE}" are
                        // replaced with the title, singer and album URL-encoded in gb2312. "{N}"
                        // cannot match inside "{NE}" because the closing brace differs.
                        musicUrl = NetUtility.BDUrl + musicUrl.Replace("{N}", Title).Replace("{NE}", HttpUtility.UrlEncode(Title, Encoding.GetEncoding("gb2312")))
                                                              .Replace("{SE}", HttpUtility.UrlEncode(Singer, Encoding.GetEncoding("gb2312")))
                                                              .Replace("{AE}", HttpUtility.UrlEncode(Album, Encoding.GetEncoding("gb2312")));

                        // Logs in with the "s" token before the player window is opened with the
                        // same service instance.
                        Service.Login(token);
                        new MusicBox(Service, musicUrl, Singer, Album, Title).Show();
                    }
                }
            }
            catch { }
        }

        //	下载音乐
        private void DoDownloadMusic(string url)
        {
            // Parses the command exactly as DoListenMusic does, then saves the track locally
            // instead of streaming it. Any exception in parsing or encoding shows the localized
            // failure message.
            try
            {
                int index = url.IndexOf("&u=");
                int index2 = url.IndexOf("&s=");

                string musicUrl = "";
                string Singer = "";
                string Album = "";
                string Title = "";
                if (index != -1 && index2 != -1 && index < index2)
                {
                    musicUrl = url.Substring(index + 3, index2 - index - 3);

                    string token = NetUtility.GetQueryValue(url, "s");

                    string musicinfo =NetUtility.GetQueryValue(url, "i");
                    string[] infos = musicinfo.Split(new char[] { '@' });

                    if (infos != null && infos.Length == 3)
                    {
                        Singer = infos[0];
                        Album = infos[1];
                        Title = infos[2];
                        string directUrl = NetUtility.GetQueryValue(url, "u");
                        if (directUrl.ToLower().StartsWith("http://"))
                        {
                            DoDownLoadMusic(directUrl, Singer, Album, Title);
                        }
                        else
                        {
                            musicUrl = NetUtility.BDUrl + musicUrl.Replace("{N}", Title).Replace("{NE}", HttpUtility.UrlEncode(Title, Encoding.GetEncoding("gb2312")))
                                                                   .Replace("{SE}", HttpUtility.UrlEncode(Singer, Encoding.GetEncoding("gb2312")))
                                                                   .Replace("{AE}", HttpUtility.UrlEncode(Album, Encoding.GetEncoding("gb2312")));

                            //请求真正的播放地址
                            DoDownLoadMusic(FetchUrl(musicUrl), Singer, Album, Title);
                        }

                        // The login and the history entry happen right after the download is
                        // queued, before and regardless of its outcome.
                        Service.Login(token);
                        Service.AddDownMusicHistory(Title, Singer, Album);
                    }
                }
            }
            catch
            {
                MessageBox.Show(ndResource.GetString("WebSite.Message.MusicFail"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        //	电子书完美阅读
        private void DoDownBook(string url)
        {
            try
            {
                url = HttpUtility.UrlDecode(url);

                string src = NetUtility.GetQueryValue(url, "url");
                string bookName = NetUtility.GetQueryValue(url, "bookname");

                long bookID = -1;
                // TryParse overwrites the -1 initial value with 0 when "bookid" is missing or not
                // a number.
                long.TryParse(NetUtility.GetQueryValue(url, "bookid"), out bookID);

                string token = NetUtility.GetQueryValue(url, "s");

                if (!string.IsNullOrEmpty(src))
                {
                    string tempSavePath = DownloadTempFolder + DateTime.Now.ToString("yyyyMMddHHmmss");
                    string ext = string.Empty;

                    try
                    {
                        // Path.GetExtension throws on characters it treats as invalid in a path,
                        // such as a '?' query mark in the URL; the catch then falls back to
                        // ".txt".
                        ext = Path.GetExtension(src);
                        tempSavePath += ext;
                    }
                    catch
                    {
                        ext = ".txt";
                        tempSavePath += ext;
                    }

                    // After a successful download, the user is asked to confirm, the file is moved
                    // to a name built from the book, and the user picks a device folder to copy it
                    // into.
                    DownloadManagerForm.GetInstance().NewDownload(src, tempSavePath, delegate(DownloadStates state, string srcPath, string savePath, long useTime)
                    {
                        if (state == DownloadStates.Successful)
                        {
                            try
                            {
                                if (string.IsNullOrEmpty(bookName))
                                {
                                    bookName = "No Name";
                                }

                                switch (ext.ToLower())
                                {
                                    case ".txt":
                                        break;
                                    // Both ".zip" and ".ndz" downloads are renamed with the ".ndz"
                                    // extension; ".txt" and any other extension keep their own.
                                    case ".zip":
                                    case ".ndz":
                                        try
                                        {
                                            ext = ".ndz";
                                        }
                                        catch { }
                                        break;
                                }

                                if (MessageBox.Show(string.Format(ndResource.GetString("WebSite.Message.IsUpload"), bookName),
                                                ndResource.GetString("Common.Message.Info"),
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                {
                                    string temp = savePath;

                                    try
                                    {
                                        // A fresh timestamped subfolder is created so the book's
                                        // own name can be used without colliding with earlier
                                        // downloads.
                                        string path = DownloadTempFolder + DateTime.Now.ToString("yyyyMMddHHmmss") + "\\";
                                        Directory.CreateDirectory(path);

                                        string target = Path.GetFullPath(path + bookName + ext);
                                        // The move happens only when the full path stays inside
                                        // the new subfolder. For example, a bookName of "Story"
                                        // with ".ndz" gives path\Story.ndz and is moved, while a
                                        // name containing "..\" leaves temp as the original
                                        // savePath.
                                        if (target.StartsWith(Path.GetFullPath(path), StringComparison.OrdinalIgnoreCase))
                                        {
                                            temp = target;
                                            File.Move(savePath, temp);
                                        }
                                    }
                                    catch
                                    { }

                                    if (!string.IsNullOrEmpty(temp))
                                    {
                                        string title = "My Book";
                                        string dir = string.Empty;
                                        WindowsMobile.DeviceFolder wddef = new DeviceFolder();
                                        // Uses the device's book folder when the device reports
                                        // one; otherwise dir stays empty.
                                        if (wddef.Contains(wddef.Book))
                                        {
                                            dir = wddef.Book;
                                        }

                                        // Falls back to \My Documents when the folder neither
                                        // exists nor can be created on the device.
                                        if (!DirectoryDevice.Exists(dir + "\\") && !DirectoryDevice.Create(dir + "\\"))
                                        {
                                            dir = "\\My Documents";
                                        }

                                        WindowsCommon.DeviceFolderBrowserDialog ddfbd = new DeviceFolderBrowserDialog(dir, title);
                                        if (DialogResult.OK == ddfbd.ShowDialog())
                                        {
                                            try
                                            {
                                                string SDResult = ddfbd.SelectedPath;
                                                // The file name is appended directly to the selected
                                                // path, so this relies on SelectedPath already
                                                // ending with a separator.
                                                SDResult += Path.GetFileName(temp);

                                                if (fileHelper.CopyToDevice(temp, SDResult))
                                                {
                                                    MessageBox.Show("下载电子书成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                                }
                                            }
                                            catch { }
                                        }

                                    }
                                }
                            }
                            catch { }
                        }
                    });

                    // Login and the novel history are recorded as soon as the download is queued,
                    // independent of whether the user later copies the book.
                    Service.Login(token);
                    Service.AddDownNovelHistory(bookID);
                }
            }
            catch { }
        }

        //	导出日历到台式机
        private void DoExportCalendar(string url)
        {
            // Logs in with the "s" token and brings an open form whose type name is NoteListForm
            // to the front. If no such form is open, only the login happens.
            string token = NetUtility.GetQueryValue(url, "s");
            Service.Login(token);

            foreach (Form f in Application.OpenForms)
            {
                if (f.GetType().Name == "NoteListForm")
                {
                    f.Activate();
                    break;
                }
            }
        }

        //	从台式机导入日历
        private void DoImportCalendar(string url)
        {
            // Same steps as the calendar export: log in, then activate NoteListForm if it is open.
            string token = NetUtility.GetQueryValue(url, "s");
            Service.Login(token);

            foreach (Form f in Application.OpenForms)
            {
                if (f.GetType().Name == "NoteListForm")
                {
                    f.Activate();
                    break;
                }
            }
        }

        //	添加闪信
        private void DoImportFlashMemo(string url)
        {
            // Same login-then-activate sequence as the calendar handlers.
            string token = NetUtility.GetQueryValue(url, "s");
            Service.Login(token);

            foreach (Form f in Application.OpenForms)
            {
                if (f.GetType().Name == "NoteListForm")
                {
                    f.Activate();
                    break;
                }
            }
        }

        //	导出闪信到台式机
        private void DoExportFlashMemo(string url)
        {
            // Reached for both "10" and "11"; it logs in and activates NoteListForm if it is open.
            string token = NetUtility.GetQueryValue(url, "s");
            Service.Login(token);

            foreach (Form f in Application.OpenForms)
            {
                if (f.GetType().Name == "NoteListForm")
                {
                    f.Activate();
                    break;
                }
            }
        }

        //  下载邀请
        private void DoInvitation(string url)
        {
            try
            {
                // The token is read before the command is decoded; the remaining fields are read
                // after decoding with the system default encoding.
                string s = NetUtility.GetQueryValue(url, "s");
                Service.Login(s);

                url = HttpUtility.UrlDecode(url, Encoding.Default);

                string fromName = NetUtility.GetQueryValue(url, "fromname");
                string fromMobile = NetUtility.GetQueryValue(url, "mobile");
                string fromGuid = NetUtility.GetQueryValue(url, "guid");

                // Builds a recommendation message containing the sender's name.
                string v = string.Format("你好！我是{0}，我最近正在使用91手机助手，感觉不错，推荐你也试试！", fromName);
            }
            catch { }
        }

        //	铃声
        private void DoDownloadRings(string url)
        {
            //快速设置手机铃声
            string ringSrc = NetUtility.GetQueryValue(url, "src");
            // This default name is replaced by the file name taken from the "src" URL whenever
            // GetFileName does not throw.
            string f_id = Path.GetTempFileName() + ".mp3";
            try
            {
                f_id = Path.GetFileName(ringSrc);
            }
            catch { }
            string tempSavePath = DownloadTempFolder + f_id;

            string src = "";
            int index = url.IndexOf("&fullsrc=");
            if (index != -1)
            {
                int Length = ("&fullsrc=").Length;
                int index2 = url.IndexOf("&s=");
                if (index2 > index)
                {
                    src = url.Substring(index + Length, index2 - index - Length);
                }
                else
                {
                    src = url.Substring(index + Length);
                }
            }

            // The ring is copied to the device only after the download succeeds.
            DownloadManagerForm.GetInstance().NewDownload(src, tempSavePath, delegate(DownloadStates state, string srcPath, string savePath, long useTime)
            {
                if (state == DownloadStates.Successful)
                {
                    SetRing(savePath);
                }
            });
        }

        private void DoDownloadTheme(string url)
        {
            // Decodes the command, takes "src" or else "fullsrc", and appends any "f_id" as an
            // extra query parameter before passing the URL to SetTheme.
            url = HttpUtility.UrlDecode(url);

            string themeUrl = NetUtility.GetQueryValue(url, "src");
            if (string.IsNullOrEmpty(themeUrl))
            {
                themeUrl = NetUtility.GetQueryValue(url, "fullsrc");
            }
            string f_id = NetUtility.GetQueryValue(url, "f_id");
            if (!string.IsNullOrEmpty(f_id))
            {
                themeUrl = themeUrl + "&f_id=" + f_id;
            }

            SetTheme(themeUrl);
        }
        #endregion

        #region invokers

        //	保存音乐到本地
        private void DoDownLoadMusic(string src, string singer, string album, string title)
        {
            // An empty source, as returned by a failed FetchUrl, starts no download.
            if (src != string.Empty)
            {
                string tempSavePath = DownloadTempFolder + DateTime.Now.ToString("yyyyMMddHHmmss");
                try
                {
                    // The extension comes from the source URL; the fallback is ".mp3" only when
                    // GetExtension throws.
                    tempSavePath += Path.GetExtension(src);
                }
                catch
                {
                    tempSavePath += ".mp3";
                }

                DownloadManagerForm.GetInstance().NewDownload(src, tempSavePath, delegate(DownloadStates state, string srcPath, string savePath, long useTime)
                {
                    if (state == DownloadStates.Successful)
                    {
                        SaveToLocal(savePath, singer, album, title);
                    }
                });
            }
        }

        private void SaveToLocal(string tempSavePath, string singer, string album, string title)
        {
            // Builds "Singer-Title.ext", or just "Title.ext" without a singer; for example, singer
            // "A", title "B" and a ".mp3" download give "A-B.mp3".
            string filename = "";
            if (!string.IsNullOrEmpty(singer))
            {
                filename = singer + "-";
            }

            filename = filename + title + Path.GetExtension(tempSavePath);

            SaveFileDialog sfd = new SaveFileDialog();
            sfd.Filter = "All Files(*.*)|*.*";
            sfd.FileName = filename;
            if (DialogResult.OK == sfd.ShowDialog())
            {
                // File.Move fails when the destination exists, so any file the user chose to
                // overwrite is deleted first; deleting a missing file does not throw.
                File.Delete(sfd.FileName);
                File.Move(tempSavePath, sfd.FileName);
            }
        }

        private void AddToiPod(string filePath, string singer, string album, string title)
        {
        }


        private void SetRing(string filePath)
        {
            // Does nothing if the path is empty or the downloaded file is gone.
            if (!string.IsNullOrEmpty(filePath) && File.Exists(filePath))
            {
                bool isStop = false;

                uploadRing(filePath, ref isStop);

                // isStop is set only when uploadRing has already shown the no-space message, so no
                // second message is shown then.
                if (!isStop)
                {
                    if (filePath != string.Empty)
                    {
                        MessageBox.Show("恭喜您，铃声上传成功！", selmevio.ndWin32.Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK);
                    }
                    else
                    {
                        MessageBox.Show("对不起,铃声上传失败！", selmevio.ndWin32.Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK);
                    }
                }
            }
        }

        #region upload & set ring

        private string uploadRing(string localFile, ref bool isStop)
        {
            //根据当前铃声存储路径的剩余空间
            //对选择的铃声进行过滤;
            //传输铃声等特殊文件到手机;
            try
            {
                // With no flash-card documents folder, the ring goes to device Documents after a
                // free-space check; with a flash card, it goes there without any check. Returns
                // the device path on success or an empty string on any failure or exception.
                DeviceFolder wddef = new DeviceFolder();
                string path = string.Empty;

                if (!wddef.Contains(wddef.DocumentsFlashCard))
                {
                    path = wddef.Documents;
                    if (!checkIsMobileSpaceEnough(new FileInfo(localFile).Length))
                    {
                        MessageBox.Show(Resource.GetInstance().GetString("Ringtone.Message.NoSpaceRoom"), selmevio.ndWin32.Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK);
                        isStop = true;
                        return string.Empty;
                    }
                }
                else
                {
                    path = wddef.DocumentsFlashCard;
                }
                //文件存储路径;
                string savePath = path.TrimEnd('\\') + @"\" + Path.GetFileName(localFile);

                //检测上传文件是否重名 重命名;
                savePath = getFileName(savePath);

                //上传文件到手机
                bool isSucc = fileHelper.CopyToDevice(localFile, savePath);
                if (isSucc)
                {
                    return savePath;
                }
                return string.Empty;
            }
            catch { return string.Empty; }
        }

        //验证空间;
        private bool checkIsMobileSpaceEnough(long uploadSize)
        {
            // Refreshes the device information before FreeSize is read, so the comparison uses
            // current figures.
            DeviceInformation.RefreshByType(4);
            //将上传File的字节数转化为K;
            if (DeviceInformation.FreeSize < uploadSize / 1000)
            {
                return false;
            }
            return true;
        }

        //重名检查;
        private string getFileName(string fileName)
        {
            // Appends _1, _2 and so on before the extension until the device reports no such file.
            // For example, if \Storage\r.mp3 and \Storage\r_1.mp3 exist, the result is
            // \Storage\r_2.mp3.
            int i = 1;
            //文件名;
            string uploadSaveName = fileName.Substring(0, fileName.LastIndexOf('\\') + 1) + Path.GetFileNameWithoutExtension(fileName);
            string ext = Path.GetExtension(fileName);
            while (FileDevice.Exists(fileName))
            {
                fileName = uploadSaveName + "_" + i.ToString() + ext;
                i++;
            }
            return fileName;
        }
        #endregion
        #region set theme

        private void SetTheme(string themeUrl)
        {
        }
        #endregion

        #endregion

        #region inner job
        /// <summary>
        /// Appends a line to WebCmdHandler.log in the application base directory and swallows any
        /// I/O error, unlike the exception overload.
        /// </summary>
        private void Log(string s)
        {
            try
            {
                using (StreamWriter sw = new StreamWriter(AppDomain.CurrentDomain.BaseDirectory + "WebCmdHandler.log", true))
                {
                    sw.WriteLine(s);
                    sw.Flush();
                }
            }
            catch { }
        }
        #endregion
    }
}
