/*
 * Static helpers gathered in the nested Common class. They cover file encoding sniffing and MD5
 * comparison, registry and network checks, and conversion between DateTime and second counts from
 * a fixed epoch. They also cover lenient number parsing, Windows-safe names and paths, size
 * formatting, fire-and-forget HTTP GET, DES on strings and files, and background task running. The
 * methods keep no shared state, so each call stands on its own. StartThreadTask and HttpGet start
 * a background thread and swallow its exceptions, so callers see neither completion nor failure;
 * the ThreadTask and ThreadCallback delegates carry work into StartThreadTask and its result back
 * out on the worker thread.
 */
using System;
using System.IO;
using System.Data;
using System.Text;
using System.Web;
using System.Net;
using System.Net.NetworkInformation;
using System.Security;
using System.Security.Cryptography;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using Microsoft.Win32;

namespace selmevio.iPhone.PcSuite
{ 
    public static partial class RunStateReport
    {
        /// <summary>
        /// Receives the object a ThreadTask returned; StartThreadTask invokes it on the worker
        /// thread, so code touching WinForms controls must marshal back to the UI thread itself.
        /// </summary>
        public delegate void ThreadCallback(object taskreturn);
        /// <summary>
        /// Unit of work for StartThreadTask: it takes the param passed there and returns the value
        /// handed to the optional ThreadCallback.
        /// </summary>
        public delegate object ThreadTask(object param);

        public static class Common
        {
            /// <summary>
            /// 获得当前毫秒数(主要用于计时方面)
            /// </summary>
            public static double TimerTicks
            {
                get
                {
                    // Seconds since local midnight, with fractions: Ticks are 100 ns units, the
                    // modulus is 86,400 seconds' worth of ticks so the value restarts at zero each
                    // midnight, and dividing by 10,000,000 gives seconds. At 12:00:00.5 this is
                    // 43200.5, and an interval spanning midnight comes out negative.
                    return ((DateTime.Now.Ticks % 864000000000) / 10000000.0);
                }
            }

            /// <summary>
            /// 获得当前TickCount
            /// </summary>
            public static int RunningTicks
            {
                get
                {
                    // Milliseconds since system start; being an int it wraps to negative after
                    // about 24.9 days, so only differences between readings are meaningful.
                    return Environment.TickCount;
                }
            }

            #region file
            /// <summary>
            /// 根据文件内容检查文件编码.
            /// </summary>
            /// <param name="file">文件全路径</param>
            /// <returns>查出的编码方式, 如果没有查到则返回 Encoding.Default</returns>
            public static Encoding CheckEncoding(string file)
            {
                Encoding encoding = Encoding.Default;
                try
                {
                    using (FileStream fs = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    {
                        // Only the first two bytes decide: EF BB counts as UTF-8 without checking
                        // the third mark byte, FF FE as little-endian Unicode, FE FF as
                        // big-endian.
                        byte[] bytes = new byte[2];
                        fs.Read(bytes, 0, 2);
                        // "X" does not zero-pad, so 0x0A formats as "A"; the three patterns still
                        // match only their exact byte pairs. A file shorter than two bytes leaves
                        // zeros in the buffer and falls to Encoding.Default, as does any open or
                        // read error via the catch.
                        switch (bytes[0].ToString("X") + bytes[1].ToString("X"))
                        {
                            case "EFBB":
                                encoding = Encoding.UTF8;
                                break;
                            case "FEFF":
                                encoding = Encoding.BigEndianUnicode;
                                break;
                            case "FFFE":
                                encoding = Encoding.Unicode;
                                break;
                            default:
                                encoding = Encoding.Default;
                                break;
                        }
                    }
                }
                catch
                {
                    encoding = Encoding.Default;
                }
                return encoding;
            }
            /// <summary>
            /// 比较两个文件是否相同，通过文件的MD5值，用于比较apk，ipa，rtf等大文件
            /// </summary>
            /// <param name="filePath1">文件路径1</param>
            /// <param name="filePath2">文件路径2</param>
            /// <returns></returns>
            public static bool CompareFile(string filePath1, string filePath2)
            {
                bool result = false;
                FileStream fileStream1 = new FileStream(filePath1, FileMode.Open, FileAccess.Read);
                FileStream fileStream2 = new FileStream(filePath2, FileMode.Open, FileAccess.Read);
                // Different lengths decide inequality without hashing; only equal-length files are
                // read in full, once each.
                if (fileStream1.Length == fileStream2.Length)
                {
                    MD5 md5 = new MD5CryptoServiceProvider();
                    byte[] hash1 = md5.ComputeHash(fileStream1);
                    byte[] hash2 = md5.ComputeHash(fileStream2);
                    // The Base64 strings of the two 16-byte digests are compared instead of the
                    // arrays, since == on byte[] compares references.
                    string path1 = Convert.ToBase64String(hash1);
                    string path2 = Convert.ToBase64String(hash2);
                    if (path1 == path2)
                        result = true;
                }
                fileStream1.Close();
                fileStream2.Close();
                return result;
            }
            /// <summary>
            /// 比较文件的md5与所给值是否相同
            /// </summary>
            /// <param name="filepath">文件路径</param>
            /// <param name="hash">所给md5值</param>
            /// <returns></returns>
            public static bool CompareHash(string filepath, string hash)
            {
                FileStream fileStream = new FileStream(filepath, FileMode.Open, FileAccess.Read);
                MD5 md5 = new MD5CryptoServiceProvider();
                byte[] hash1 = md5.ComputeHash(fileStream);
                fileStream.Close();
                string path1 = Convert.ToBase64String(hash1);
                // hash must be the Base64 form that GetHash produces; the match is exact and
                // case-sensitive, so a hex digest never matches.
                if (path1 == hash)
                    return true;
                return false;
            }
            /// <summary>
            /// 获得文件的md5值
            /// </summary>
            /// <param name="filePath">文件路径</param>
            /// <returns></returns>
            public static string GetHash(string filePath)
            {
                FileStream fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read);
                MD5 md5 = new MD5CryptoServiceProvider();
                byte[] hash = md5.ComputeHash(fileStream);
                fileStream.Close();
                return Convert.ToBase64String(hash);
            }
            #endregion

            #region wincommon
            public static bool NetworkIsAvailable()
            {
                // True when the system reports some network connection up; says nothing about
                // reaching a particular host.
                return NetworkInterface.GetIsNetworkAvailable();
            }

            /// <summary>
            /// 判断是否存在OUTLOOK程序。
            /// </summary>
            /// <returns></returns>
            public static bool OutlookIsAvailable()
            {
                bool result = false;
                RegistryKey optKey = null;
                try
                {
                    // Only the presence of the App Paths key for OUTLOOK.EXE is tested; its values
                    // are not read. The key is opened read-only and closed in finally.
                    optKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE");
                    if (optKey != null)
                    {
                        result = true;
                    }
                }
                finally
                {
                    if (optKey != null)
                    {
                        optKey.Close();
                    }
                }
                return result;
            }
            #endregion

            #region time
            public static long GetPhoneTime(DateTime date_time, DateTime standard_time)
            {
                // Whole seconds from standard_time to date_time; the cast truncates toward zero
                // and the result is negative for earlier dates. GetPcTime with the same
                // standard_time reverses it.
                TimeSpan span = date_time - standard_time;
                return (long)span.TotalSeconds;
            }

            public static DateTime GetPcTime(long date_integer)
            {
                // The default epoch is parsed with the current culture's rules; 3600 yields
                // 2001-01-01 09:00.
                return GetPcTime(date_integer, DateTime.Parse("2001-1-1 8:00"));
            }

            public static DateTime GetPcTime(long date_integer, DateTime standard_time)
            {
                return standard_time.AddSeconds(date_integer);
            }

            public static DateTime? GetDateTimeFromString(string dateTimeString)
            {
                DateTime dt;
                if (DateTime.TryParse(dateTimeString, out dt))
                {
                    return dt;
                }
                return null;
            }
            #endregion

            #region number
            public static int? CInteger(string value)
            {
                int integer;
                // Everything from the first '.' is dropped, so "12.7" gives 12 and "-3.9" gives -3
                // (truncation, not rounding), while ".5" leaves an empty string and yields null.
                // Null, empty or non-numeric input and values outside int range also give null.
                if (!string.IsNullOrEmpty(value))
                {
                    int index = value.IndexOf(".");
                    if (index != -1)
                    {
                        value = value.Substring(0, index);
                    }
                }
                if (int.TryParse(value, out integer))
                {
                    return integer;
                }
                return null;
            }
            #endregion

            #region object
            public static string SearchXmlByKey(string xmlText, string xmlKey)
            {
                string value = string.Empty;
                int testIndex = 0;
                int index = 0;

                // Plist-style lookup: the value is the text of the first <string> element after
                // the first occurrence of xmlKey. A key found at position 0 is treated like a
                // missing one, and any missing tag gives an empty string.
                testIndex = xmlText.IndexOf(xmlKey);

                if (testIndex > 0)
                {
                    index = xmlText.IndexOf("<string>", testIndex);
                    if (index > testIndex)
                    {
                        index += "<string>".Length;
                        testIndex = xmlText.IndexOf("</string>", index);
                        if (testIndex > index)
                        {
                            // For "<key>Name</key><string> Phone </string>" and key "Name" this
                            // takes " Phone ", which the Trim below turns into "Phone".
                            value = xmlText.Substring(index, testIndex - index);
                        }
                    }
                }

                return value.Trim();
            }

            /// <summary>
            /// 通过对象序列化方法进行深度克隆对象
            /// </summary>
            /// <param name="src">被克隆对象</param>
            /// <returns></returns>
            public static object DeepClone(object src)
            {
                MemoryStream ms = new MemoryStream();

                BinaryFormatter formatter = new BinaryFormatter();

                // Every object in the graph must be serializable or Serialize throws; the clone
                // shares no references with src.
                formatter.Serialize(ms, src);

                // Rewinding is required, otherwise Deserialize would start reading at the end of
                // the stream and fail.
                ms.Position = 0;

                return formatter.Deserialize(ms);
            }
            #endregion

            #region string
            public static string GetTempFileFullName()
            {
                // Path.GetTempFileName creates a new empty file in the temp folder on each call
                // and returns its full path.
                return Path.GetTempFileName();
            }

            public static string GetTempFileName()
            {
                string fullName = GetTempFileFullName();
                // Keeps only the part after the last backslash; the file just created stays on
                // disk under its full path.
                return fullName.Substring(fullName.LastIndexOf("\\") + 1);
            }

            public static string GetLegalWinName(string name)
            {
                if (string.IsNullOrEmpty(name))
                {
                    return string.Empty;
                }

                // Each reserved character, tab and line break becomes '_', so "a:b?.txt" gives
                // "a_b_.txt" and the length is unchanged.
                name = name
                    .Replace("\\", "_")
                    .Replace("/", "_")
                    .Replace(":", "_")
                    .Replace("*", "_")
                    .Replace("?", "_")
                    .Replace("\"", "_")
                    .Replace("<", "_")
                    .Replace(">", "_")
                    .Replace("|", "_")
                    .Replace("\t", "_")
                    .Replace("\n", "_")
                    .Replace("\r", "_");

                return name;
            }

            public static string GetLegalWinPath(string path)
            {
                if (string.IsNullOrEmpty(path))
                {
                    return string.Empty;
                }

                string temp = string.Empty;
                string[] pathArray = null;

                // Splits into the directory part, up to and including the last backslash, and the
                // file name. With no backslash LastIndexOf is -1, the whole input becomes the name
                // and the directory part is empty.
                string fileName = path.Substring(path.LastIndexOf("\\") + 1);
                path = path.Substring(0, path.LastIndexOf("\\") + 1);

                // The directory part ends in a backslash, so the last array element is empty; it
                // adds one extra trailing backslash that the Remove below strips.
                pathArray = path.Split(new char[] { '\\' });

                if (pathArray != null)
                {
                    // Each piece keeps the separator after it, and a drive such as "C:" its colon.
                    foreach (string item in pathArray)
                    {
                        temp += (temp.Length == 0 && item.Length == 2 && item[1] == ':' ? item : item
                            .Replace(":", "_")
                            .Replace("*", "_")
                            .Replace("?", "_")
                            .Replace("\"", "_")
                            .Replace("<", "_")
                            .Replace(">", "_")
                            .Replace("|", "_")
                            .Replace("\t", "_")
                            .Replace("\n", "_")
                            .Replace("\r", "_")) + "\\";
                    }
                }
                // Trace for "C:\a:b\c?.txt": pieces "C:", "a:b" and "" build "C:\a_b\\", Remove
                // drops the last separator, and the cleaned name gives "C:\a_b\c_.txt". For a name
                // without backslash temp is "\" and Remove leaves "" before the name.
                return temp.Remove(temp.Length - 1) + GetLegalWinName(fileName);
            }

            /// <summary>
            /// 格式化文件大小
            /// </summary>
            /// <param name="fileSize">文件真实值</param>
            /// <returns>格式化后的值</returns>
            public static string FormatFileSize(int fileSize)
            {
                // Widened to long so both overloads share one formatter.
                return FormatFileSize((long)fileSize);
            }

            /// <summary>
            /// 格式化文件大小
            /// </summary>
            /// <param name="fileSize">文件真实值</param>
            /// <returns>格式化后的值</returns>
            public static string FormatFileSize(long fileSize)
            {
                // Each unit's upper boundary is inclusive: 1023 gives "1023 bytes", 1536 gives
                // "1.50 KB", 1048576 gives "1024.00 KB" and 1073741824 gives "1024.00 MB";
                // anything larger is GB. Negative sizes take the bytes branch, and F2 uses the
                // current culture's decimal separator.
                if (fileSize < 1024)
                {
                    return string.Format("{0} bytes", fileSize);
                }
                else if (fileSize >= 1024 && fileSize <= 1048576)
                {
                    return string.Format("{0:F2} KB", (fileSize / 1024.0));
                }
                else if (fileSize >= 1048576 && fileSize <= 1073741824)
                {
                    return string.Format("{0:F2} MB", (fileSize / 1024.0 / 1024));
                }
                else if (fileSize >= 1024 * 1024 * 1024)
                {
                    return string.Format("{0:F2} GB", (fileSize / 1024.0 / 1024 / 1024));
                }

                return "";
            }
            #endregion

            #region http
            public static void HttpGet(string url)
            {
                HttpGet(url, false);
            }
            public static void HttpGet(string url, bool urlUrlEncodeg)
            {
                if (urlUrlEncodeg)
                {
                    // EscapeUriString escapes characters such as spaces and non-ASCII but leaves
                    // reserved ones like & and ? in place, so an assembled query string keeps its
                    // structure.
                    url = Uri.EscapeUriString(url);
                }
                try
                {
                    // Fire-and-forget: the worker opens the response stream and disposes it at
                    // once, so the request is sent but the body is not read and the outcome is
                    // never reported. All errors, a malformed URL included, are swallowed.
                    ParameterizedThreadStart task = new ParameterizedThreadStart(delegate(object o)
                    {
                        try { using (new WebClient().OpenRead(o as string)) { } }
                        catch { }
                    });
                    // A background thread, so a pending request does not keep the process alive at
                    // exit.
                    new Thread(task) { IsBackground = true }.Start(url);
                }
                catch { }
            }
            #endregion

            #region des
            /// <summary>
            /// des加密
            /// </summary>
            /// <param name="encryptString"></param>
            /// <param name="pKey"></param>
            /// <param name="iKey"></param>
            /// <returns></returns>
            public static string EncryptDES(string encryptString, string pKey, string iKey)
            {
                try
                {
                    // The key is padded with spaces or cut to 8 characters, then UTF-8 encoded; a
                    // non-ASCII character makes it longer than DES's 8-byte key and the catch
                    // returns the input. iKey is used as-is and must encode to exactly 8 bytes.
                    byte[] rgbKey = Encoding.UTF8.GetBytes(pKey.PadRight(8).Substring(0, 8));
                    byte[] rgbIV = Encoding.UTF8.GetBytes(iKey);
                    byte[] inputByteArray = Encoding.UTF8.GetBytes(encryptString);
                    DESCryptoServiceProvider dCSP = new DESCryptoServiceProvider();
                    MemoryStream mStream = new MemoryStream();
                    CryptoStream cStream = new CryptoStream(mStream, dCSP.CreateEncryptor(rgbKey, rgbIV), CryptoStreamMode.Write);
                    cStream.Write(inputByteArray, 0, inputByteArray.Length);
                    // FlushFinalBlock writes the padded last block, without which the output would
                    // lack its final bytes; the provider's default mode and padding apply.
                    cStream.FlushFinalBlock();
                    return Convert.ToBase64String(mStream.ToArray());
                }
                catch
                {
                    // Failure returns the plaintext unchanged, so callers cannot tell from the
                    // result alone whether encryption happened.
                    return encryptString;
                }
            }

            /// <summary>
            /// des解密
            /// </summary>
            /// <param name="decryptString"></param>
            /// <param name="pKey"></param>
            /// <param name="iKey"></param>
            /// <returns></returns>
            public static string DecryptDES(string decryptString, string pKey, string iKey)
            {
                try
                {
                    byte[] rgbKey = Encoding.UTF8.GetBytes(pKey.PadRight(8).Substring(0, 8));
                    byte[] rgbIV = Encoding.UTF8.GetBytes(iKey);
                    // Expects the Base64 text from EncryptDES made with the same key and IV; bad
                    // Base64 or a wrong key, which shows up as a padding error, lands in the catch
                    // and returns the input unchanged.
                    byte[] inputByteArray = Convert.FromBase64String(decryptString);
                    DESCryptoServiceProvider DCSP = new DESCryptoServiceProvider();
                    MemoryStream mStream = new MemoryStream();
                    CryptoStream cStream = new CryptoStream(mStream, DCSP.CreateDecryptor(rgbKey, rgbIV), CryptoStreamMode.Write);
                    cStream.Write(inputByteArray, 0, inputByteArray.Length);
                    cStream.FlushFinalBlock();
                    return Encoding.UTF8.GetString(mStream.ToArray());
                }
                catch
                {
                    return decryptString;
                }
            }

            /// <summary>
            /// 对文件进行des加密
            /// </summary>
            /// <param name="path">文件路径</param>
            /// <param name="key">加密的key</param>
            /// <param name="IV">加密的IV</param>
            /// <returns></returns>
            public static bool DesCryptoFile(string path, string key, string IV)
            {
                // Encrypts the file in place.
                return DesCryptoFile(path, key, IV, false);
            }

            /// <summary>
            /// 对文件进行des加密，或者解密
            /// </summary>
            /// <param name="path">文件路径</param>
            /// <param name="key">加密的key</param>
            /// <param name="IV">加密的IV</param>
            /// <param name="isDecrypt">是否进行解密操作</param>
            /// <returns></returns>
            public static bool DesCryptoFile(string path, string key, string IV, bool isDecrypt)
            {
                // Output goes to a sibling file named path + ".tmp", which replaces the original
                // only after the whole stream is written.
                string tmpPath = ".tmp";
                FileStream sourceFile = null;
                FileStream cryptoFile = null;
                try
                {
                    // Unlike the string methods, key and IV are not padded: each must UTF-8 encode
                    // to exactly 8 bytes, or creating the transform throws and false is returned.
                    byte[] rgbKey = Encoding.UTF8.GetBytes(key);
                    byte[] rgbIV = Encoding.UTF8.GetBytes(IV);
                    byte[] buf = new byte[1024];
                    sourceFile = File.OpenRead(path);
                    cryptoFile = File.OpenWrite(path + tmpPath);
                    DESCryptoServiceProvider dCSP = new DESCryptoServiceProvider();
                    ICryptoTransform trans;
                    if (!isDecrypt)
                    {
                        trans = dCSP.CreateEncryptor(rgbKey, rgbIV);
                    }
                    else
                    {
                        trans = dCSP.CreateDecryptor(rgbKey, rgbIV);
                    }
                    CryptoStream cStream = new CryptoStream(cryptoFile, trans, CryptoStreamMode.Write);
                    int rl = 0;
                    // Copies in 1024-byte chunks; Read returns the count actually filled, so the
                    // last short chunk is written with its true length.
                    while (sourceFile.Position < sourceFile.Length)
                    {
                        rl = sourceFile.Read(buf, 0, buf.Length);
                        cStream.Write(buf, 0, rl);
                    }
                    cStream.Flush();
                    // Closing the CryptoStream writes the final padded block and closes the temp
                    // file as well; both files must be closed before Delete and Move, which would
                    // otherwise hit a sharing violation.
                    cStream.Close();
                    sourceFile.Close();
                    cryptoFile.Close();
                    // The original is deleted before the move, so between these two calls only the
                    // .tmp file holds the data.
                    File.Delete(path);
                    File.Move(path + tmpPath, path);
                    return true;
                }
                catch
                {
                    if (sourceFile != null)
                    {
                        sourceFile.Close();
                    }
                    if (cryptoFile != null)
                    {
                        cryptoFile.Close();
                    }
                    // On failure the partial temp file is removed; the original stays untouched as
                    // long as the failure came before the Delete above.
                    if (File.Exists(path + tmpPath))
                    {
                        File.Delete(path + tmpPath);
                    }
                    return false;
                }
            }
            #endregion

            #region thread
            public static void StartThreadTask(ThreadTask task, object param)
            {
                // Runs the task without a callback, so its return value is dropped.
                StartThreadTask(task, param, null);
            }
            public static void StartThreadTask(ThreadTask task, object param, ThreadCallback callback)
            {
                ThreadStart work = null;
                try
                {
                    if (work == null)
                    {
                        // The closure captures task, param and callback; the callback receives the
                        // task's return value and is skipped if the task throws.
                        work = () =>
                        {
                            // Exceptions from the task or the callback are swallowed here, so a
                            // failing task ends silently.
                            try
                            {
                                if (callback != null)
                                {
                                    callback.Invoke(task.Invoke(param));
                                }
                                else
                                {
                                    task.Invoke(param);
                                }
                            }
                            catch
                            {
                            }
                        };
                    }
                    // A background thread, so unfinished tasks do not keep the application from
                    // exiting.
                    new Thread(work) { IsBackground = true }.Start();
                }
                catch
                {
                }
            }
            #endregion
        }
    }
}
