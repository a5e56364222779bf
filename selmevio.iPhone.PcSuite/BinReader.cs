/*
 * Gathers usage counts per device id, turns them into DES-encrypted form bodies keyed by an
 * encrypted request URL, keeps pending bodies in a DES-encrypted local file, and posts them from a
 * background task. Read registers a binData for a uniqueid and makes it current. AddpCount,
 * AddiCount and analyze add counts to that binData. Save moves each non-empty binData into
 * prepostDic and writes prepostDic to the file at path. Update loads that file, posts up to 50
 * entries, drops the ones that went through and trims the file. The singleton shares dataDic,
 * prepostDic and currentId across these calls, and SetPath must run before Save or Load can reach
 * the file.
 */
using System;
using System.IO;
using System.Text;
using System.Net;
using System.Web;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace selmevio.iPhone.PcSuite
{
    public static partial class RunStateReport
    {
        /// <summary>
        /// Singleton reached through GetInstance, whose private constructor blocks direct creation;
        /// the static MakeParams, MakeUrl and Open also work without an instance.
        /// </summary>
        public sealed class BinReader
        {
            [DllImport("Codes/ndMedia.dll", CallingConvention = CallingConvention.Cdecl)]
            public static extern int GetndImageInfo(byte[] data, uint len, byte[] res, byte[] key);

            /// <summary>
            /// Used by SetUrl and Open whenever the caller passes a null or empty url.
            /// </summary>
            private static readonly string defaultUrl = "http://stats.example/stat.php";
            /// <summary>
            /// Size limit in bytes for the pending file; CheckFile replaces a larger file with an
            /// empty one.
            /// </summary>
            private static readonly long max_file_length = 1024000;
            /// <summary>
            /// Caps how many entries one update pass tries, counting failures as well as successes.
            /// </summary>
            private static readonly int p_max = 50;
            /// <summary>
            /// Number of consecutive failed posts after which update stops the pass.
            /// </summary>
            private static readonly int retrytimes = 5;
            /// <summary>
            /// The static field, not the same-named parameters of Read and MakeParams: its UTF-8
            /// bytes are the key for GetndImageInfo, and it is also the second key argument to
            /// Common.DesCryptoFile.
            /// </summary>
            private static readonly string phone = "brirero";
            /// <summary>
            /// First key argument to Common.DesCryptoFile in both Save and Load, so both sides must
            /// keep the same value.
            /// </summary>
            private static readonly string lfk = "LOGKEY00";                                                         //统计日志文件加密key
            /// <summary>
            /// Indexed 0 to 9 by binData.key and by the random key in Open, which comes from
            /// Random.Next(10); it must keep ten entries and stay aligned with ivArray.
            /// </summary>
            private static readonly string[] keyArray = new string[] { "REQKEY00", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001" };        //http请求加密Key
            /// <summary>
            /// IVs paired by index with keyArray for the same EncryptDES calls.
            /// </summary>
            private static readonly string[] ivArray = new string[] { "REQIV000", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001", "test0001" };          //http请求加密IV
            /// <summary>
            /// Buffered statistics for one uniqueid; Serializable so Common.DeepClone can copy it
            /// in Save.
            /// </summary>
            [Serializable]
            private class binData
            {
                /// <summary>
                /// Index 0 to 9 into keyArray and ivArray, used both for the URL query and for the
                /// body built in ToString.
                /// </summary>
                internal int key = 0;
                internal string Id = string.Empty;
                /// <summary>
                /// Full request URL built once by SetUrl; Save uses it as the key in prepostDic.
                /// </summary>
                internal string url = string.Empty;

                #region cls
                /// <summary>
                /// Totals for one name, version, date and source combination, written as six
                /// pipe-separated fields.
                /// </summary>
                [Serializable]
                private class iCount
                {
                    public int count = 0;
                    public int usetime = 0;

                    public string name = "";
                    public string ver = "";
                    public string date = "";
                    public string source = "";

                    public override string ToString()
                    {
                        // Pipes inside text fields become underscores so the pipe stays an
                        // unambiguous separator, e.g. name "a|b" with count 2 gives
                        // "a_b|ver|2|...".
                        return string.Format("{0}|{1}|{2}|{3}|{4}|{5}", name.Replace("|", "_"), ver.Replace("|", "_"), count, usetime, date.Replace("|", "_"), source.Replace("|", "_"));
                    }
                }
                /// <summary>
                /// Totals for one name and date pair, written as three pipe-separated fields.
                /// </summary>
                [Serializable]
                private class pCount
                {
                    public int count = 0;

                    public string name = "";
                    public string date = "";

                    public override string ToString()
                    {
                        return string.Format("{0}|{1}|{2}", name.Replace("|", "_"), count, date.Replace("|", "_"));
                    }
                }
                #endregion

                /// <summary>
                /// Keyed by name+ver+date+source concatenated, so repeated reports of the same
                /// combination add up in one entry.
                /// </summary>
                private Dictionary<string, iCount> iDic = new Dictionary<string, iCount>();
                private Dictionary<string, pCount> pDic = new Dictionary<string, pCount>();
                /// <summary>
                /// Names whose counts are ignored, compared against the trimmed, lowercased name
                /// with NULs removed.
                /// </summary>
                private List<string> filterList = new List<string>();

                internal binData(string id, int key)
                {
                    this.Id = id;
                    this.key = key;
                }

                internal void SetUrl(string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid)
                {
                    SetUrl(string.Empty, cmd, src, srcver, phone, psys, pver, uniqueid);
                }
                internal void SetUrl(string url, string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid)
                {
                    if (string.IsNullOrEmpty(url))
                    {
                        url = defaultUrl;
                    }
                    // The query is built and encrypted here, once, with this binData's key, so it
                    // carries the time the entry was created rather than the time it is sent.
                    this.url = BinReader.MakeUrl(url, this.key, BinReader.MakeParams(cmd, src, srcver, phone, psys, pver, uniqueid));
                }

                /// <summary>
                /// Stored exactly as given; because AddiCount and AddpCount lowercase the name
                /// before comparing, an entry with capitals never matches.
                /// </summary>
                internal void SetFilter(string key)
                {
                    if (!filterList.Contains(key))
                    {
                        filterList.Add(key);
                    }
                }

                internal void AddiCount(string name, string ver, int count, int usetime, string date, string source)
                {
                    try
                    {
                        // NUL characters, surrounding spaces and case are stripped only for the
                        // filter test; the stored key and name keep the original text.
                        if (!filterList.Contains(name.Replace("\0", "").Trim().ToLower()))
                        {
                            string key = name + ver + date + source;
                            // First sighting creates the entry; later ones with the same key add
                            // count and usetime, e.g. counts 2 then 3 give 5.
                            if (!iDic.ContainsKey(key))
                            {
                                iDic.Add(key, new iCount());
                            }
                            iDic[key].name = name;
                            iDic[key].ver = ver;
                            iDic[key].count += count;
                            iDic[key].usetime += usetime;
                            iDic[key].date = date;
                            iDic[key].source = source;
                        }
                    }
                    catch
                    {
                    }
                }

                /// <summary>
                /// Same filtering and merging as AddiCount, keyed by name+date.
                /// </summary>
                internal void AddpCount(string name, int count, string date)
                {
                    try
                    {
                        if (!filterList.Contains(name.Replace("\0", "").Trim().ToLower()))
                        {
                            string key = name + date;
                            if (!pDic.ContainsKey(key))
                            {
                                pDic.Add(key, new pCount());
                            }
                            pDic[key].name = name;
                            pDic[key].count += count;
                            pDic[key].date = date;
                        }
                    }
                    catch
                    { 
                    }
                }

                /// <summary>
                /// Builds
                /// "&amp;iCount[0]=...&amp;iCount[1]=...&amp;pCount[0]=...&amp;timestamp=now",
                /// encrypts it with this entry's key and IV and prefixes "p=", giving a form body
                /// for a POST.
                /// </summary>
                public override string ToString()
                {
                    StringBuilder sb = new StringBuilder();

                    int index = 0;
                    foreach (string key in iDic.Keys)
                    {
                        sb.Append(string.Format("&iCount[{0}]={1}", index, iDic[key].ToString()));
                        index++;
                    }
                    // pCount entries are numbered from zero again, separately from the iCount
                    // entries.
                    index = 0;
                    foreach (string key in pDic.Keys)
                    {
                        sb.Append(string.Format("&pCount[{0}]={1}", index, pDic[key].ToString()));
                        index++;
                    }

                    sb.Append(string.Format("&timestamp={0}", DateTime.Now.ToString()));

                    return "p=" + Common.EncryptDES(sb.ToString(), BinReader.keyArray[this.key], BinReader.ivArray[this.key]);
                }

                /// <summary>
                /// Number of distinct iCount entries; Save skips a binData when this and pLenth are
                /// both zero.
                /// </summary>
                internal int iLength
                {
                    get
                    {
                        return iDic.Count;
                    }
                }

                internal int pLenth
                {
                    get
                    {
                        return pDic.Count;
                    }
                }
            }

            private static readonly object locker = new object();
            /// <summary>
            /// Lazily created by GetInstance and cleared by Release.
            /// </summary>
            private static BinReader instance = null;
            private string path = string.Empty;
            /// <summary>
            /// Path of the record file that analyze reads and then deletes.
            /// </summary>
            private string iTemp = string.Empty;
            /// <summary>
            /// uniqueid from the latest Read; SetFilter and the public AddpCount act only on this
            /// entry.
            /// </summary>
            private string currentId = string.Empty;

            /// <summary>
            /// Buffered statistics per uniqueid, from Read until Save moves them out.
            /// </summary>
            private Dictionary<string, binData> dataDic = new Dictionary<string, binData>();
            /// <summary>
            /// Pending uploads, request URL to encrypted body, filled by Save and Load and emptied
            /// as update posts.
            /// </summary>
            private Dictionary<string, string> prepostDic = new Dictionary<string, string>();

            private BinReader()
            {
            }

            /// <summary>
            /// Double-checked locking, so only one thread creates the instance even when several
            /// call at the same time.
            /// </summary>
            public static BinReader GetInstance()
            {
                if (instance == null)
                {
                    lock (locker)
                    {
                        if (instance == null)
                        {
                            instance = new BinReader();
                            // Turns off the Expect: 100-continue handshake process-wide, so POSTs
                            // send their body straight away; set once with the first instance.
                            ServicePointManager.Expect100Continue = false;
                        }
                    }
                }
                return instance;
            }

            /// <summary>
            /// A later GetInstance makes a fresh object, so anything held in memory and not yet
            /// saved is lost.
            /// </summary>
            public static void Release()
            {
                instance = null;
            }

            /// <summary>
            /// Runs with a thread-task signature; id is the uniqueid whose binData receives the
            /// decoded records.
            /// </summary>
            private object analyze(object id)
            {
                string key = (string)id;
                if (File.Exists(iTemp))
                {
                    FileStream fs = null;
                    try
                    {
                        fs = new FileStream(iTemp, FileMode.Open, FileAccess.Read);

                        string name = string.Empty;
                        string date = string.Empty;
                        string version = string.Empty;
                        string installsoft = string.Empty;
                        int lenth = 0;
                        // Each record takes exactly 200 bytes both in the file and after decoding,
                        // and the offsets below split the decoded 200 bytes.
                        uint recordLenth = 200;
                        uint usetime = 0;
                        uint times = 0;
                        byte[] keyBytes = Encoding.UTF8.GetBytes(phone);
                        byte[] recordBytes = new byte[recordLenth];
                        byte[] tempBytes = new byte[recordLenth];

                        while (fs.Position < fs.Length)
                        {
                            try
                            {
                                // One-based count of the record being read, used to jump to the
                                // start of the next record.
                                lenth++;
                                fs.Read(recordBytes, 0, (int)recordLenth);
                                if (GetndImageInfo(recordBytes, recordLenth, tempBytes, keyBytes) != 0)
                                {
                                    // Fixed-width fields: name 0-127, usetime 128-131, times
                                    // 132-135, date 136-151, version 152-167, installsoft 168-199;
                                    // the public AddiCount removes NUL padding.
                                    name = Encoding.UTF8.GetString(tempBytes, 0, 128);
                                    usetime = BitConverter.ToUInt32(tempBytes, 128);
                                    times = BitConverter.ToUInt32(tempBytes, 132);
                                    date = Encoding.UTF8.GetString(tempBytes, 136, 16);
                                    version = Encoding.UTF8.GetString(tempBytes, 152, 16);
                                    installsoft = Encoding.UTF8.GetString(tempBytes, 168, 32);
                                    AddiCount(key, name, date, version, installsoft, usetime, times);
                                }
                                else
                                {
                                    // A record the native call rejects is skipped by moving to
                                    // lenth*200, e.g. a bad third record moves the stream to 600,
                                    // the start of the fourth.
                                    fs.Position = (lenth * recordLenth);
                                }
                            }
                            catch
                            {
                                fs.Position = (lenth * recordLenth);
                            }
                        }
                        fs.Close();
                        fs = null;
                        // The record file is deleted only after a full pass; on an exception in
                        // opening or reading it stays for a later run.
                        File.Delete(iTemp);
                    }
                    catch
                    {
                        if (fs != null)
                        {
                            fs.Close();
                        }
                    }
                }
                return null;
            }

            /// <summary>
            /// Background body of Update; its argument is unused.
            /// </summary>
            private object update(object notuse)
            {
                try
                {
                    // Merges the saved file into prepostDic first, so entries from earlier
                    // sessions are sent too.
                    Load();
                    WebClient client = new WebClient();

                    int retry = 0;
                    int total = 0;
                    List<string> postedKey = new List<string>();

                    foreach (string url in prepostDic.Keys)
                    {
                        try
                        {
                            // total rises before each attempt, so failed attempts also count
                            // towards the p_max limit of 50.
                            if (total < p_max)
                            {
                                total++;
                            }
                            else
                            {
                                break;
                            }
                            byte[] bytes = Encoding.UTF8.GetBytes(prepostDic[url]);
                            // Headers.Add is called on the same client for each entry.
                            client.Headers.Add("Content-Type", "application/x-www-form-urlencoded");
                            client.Headers.Add("ContentLength", bytes.Length.ToString());
                            client.UploadData(url, "POST", bytes);
                            postedKey.Add(url);                            
                            // A success resets the counter, so only retrytimes consecutive
                            // failures end the pass early.
                            retry = 0;
                        }
                        catch
                        {
                            retry++;
                            if (retry >= retrytimes)
                            {
                                break;
                            }
                        }
                    }

                    // Removal happens after the loop because a Dictionary cannot change while its
                    // keys are being enumerated.
                    foreach (string item in postedKey)
                    {
                        if (prepostDic.ContainsKey(item))
                        {
                            prepostDic.Remove(item);
                        }
                    }

                    client.Dispose();
                    client = null;
                }
                catch
                {
                }

                // Runs even when the upload part throws.
                CheckFile();

                return null;
            }

            /// <summary>
            /// A file larger than max_file_length is replaced by an empty file, dropping everything
            /// saved in it.
            /// </summary>
            private void CheckFile()
            {
                if (File.Exists(path))
                {
                    try
                    {
                        FileInfo fi = new FileInfo(path);
                        if (fi.Length > max_file_length)
                        {
                            fi.Delete();
                            File.Create(path).Close();
                        }
                    }
                    catch
                    {
                    }
                }
            }

            private void Load()
            {
                try
                {
                    if (File.Exists(path))
                    {
                        // Works on a temporary copy so decrypting never touches the file at path.
                        string tmp = Path.GetTempFileName();
                        File.Copy(path, tmp, true);
                        // The trailing true selects the opposite direction from the call in Save,
                        // which leaves that argument out.
                        if (Common.DesCryptoFile(tmp, lfk, phone, true))
                        {
                            FileStream fs = null;
                            try
                            {
                                if (File.Exists(tmp))
                                {
                                    fs = new FileStream(tmp, FileMode.Open);
                                    if (fs.Length > 0)
                                    {
                                        string key;
                                        string value;
                                        int length;
                                        byte[] lenBuf = new byte[4];

                                        // Reads the layout Save writes: a 4-byte length, key
                                        // bytes, a 4-byte length, value bytes, repeated to the
                                        // end.
                                        while (fs.Position < fs.Length)
                                        {
                                            fs.Read(lenBuf, 0, 4);
                                            length = BitConverter.ToInt32(lenBuf, 0);
                                            byte[] keyBuf = new byte[length];
                                            fs.Read(keyBuf, 0, length);
                                            key = Encoding.UTF8.GetString(keyBuf);
                                            fs.Read(lenBuf, 0, 4);
                                            length = BitConverter.ToInt32(lenBuf, 0);
                                            byte[] valueBuf = new byte[length];
                                            fs.Read(valueBuf, 0, length);
                                            value = Encoding.UTF8.GetString(valueBuf);

                                            // Entries already in memory keep their value; the file
                                            // copy of the same URL is ignored.
                                            if (!prepostDic.ContainsKey(key))
                                            {
                                                prepostDic.Add(key, value);
                                            }
                                        }
                                    }
                                    fs.Close();
                                    fs = null;
                                }
                            }
                            catch
                            {
                                if (fs != null)
                                {
                                    fs.Close();
                                }
                            }
                        }
                        // The decrypted copy is deleted whether or not decryption succeeded.
                        File.Delete(tmp);
                    }
                    else
                    {
                        return;
                    }
                }
                catch
                {
                }
            }

            public void SetPath(string path)
            {
                this.path = path;
                // Trims an oversized file at once so later Save and Load calls start from a file
                // within the limit.
                CheckFile();
            }

            public void SetFilter(string filter)
            {
                if (dataDic.ContainsKey(currentId))
                {
                    dataDic[currentId].SetFilter(filter);
                }
            }

            public void Read(string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid)
            {
                Read(cmd, src, srcver, phone, psys, pver, uniqueid, null);
            }

            public void Read(string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid, List<string> filterlist)
            {
                Read(string.Empty, cmd, src, srcver, phone, psys, pver, uniqueid, filterlist);
            }

            /// <summary>
            /// Creates a binData only the first time a uniqueid is seen; later calls just make that
            /// id current and ignore url, cmd, the other values and filterlist.
            /// </summary>
            public void Read(string url, string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid, List<string> filterlist)
            {
                currentId = uniqueid;

                if (!dataDic.ContainsKey(currentId))
                {
                    int key = 0;
                    // Seeded from a new Guid's hash so instances created close together don't
                    // share a seed; the key lands in 0 to 9.
                    Random o = new Random(Guid.NewGuid().GetHashCode());
                    key = o.Next(10);

                    binData d = new binData(uniqueid, key);
                    d.SetUrl(url, cmd, src, srcver, phone, psys, pver, uniqueid);
                    if (filterlist != null && filterlist.Count > 0)
                    {
                        foreach (string item in filterlist)
                        {
                            d.SetFilter(item);
                        }
                    }
                    dataDic.Add(uniqueid, d);
                }
            }

            public void AddpCount(string name)
            {
                if (dataDic.ContainsKey(currentId))
                {
                    // Each call adds 1 for today's date in yyyy-MM-dd form; nothing is recorded
                    // before Read has set a current id.
                    dataDic[currentId].AddpCount(name, 1, DateTime.Now.Date.ToString("yyyy-MM-dd"));   
                }
            }

            /// <summary>
            /// Takes the uniqueid explicitly rather than currentId, so analyze can fill any
            /// registered entry; unknown ids are ignored.
            /// </summary>
            public void AddiCount(string uniqueId, string name, string date, string version, string installsoft, uint usetime, uint times)
            {
                if (dataDic.ContainsKey(uniqueId))
                {
                    // Strips the NUL padding from the fixed-width record fields and casts the
                    // unsigned counts to int.
                    dataDic[uniqueId].AddiCount(name.Replace("\0", ""), version.Replace("\0", ""), (int)times, (int)usetime, date.Replace("\0", ""), installsoft.Replace("\0", ""));
                }
            }

            public void Update()
            {
                // Returns at once; the upload runs in update on a task started by
                // Common.StartThreadTask.
                Common.StartThreadTask(new ThreadTask(update), null, null);
            }

            public void Save()
            {
                try
                {
                    string temp = Path.GetTempFileName();
                    FileStream fs = null;
                    try
                    {
                        // Iterates over a deep copy so entries can be removed from dataDic inside
                        // the loop.
                        Dictionary<string, binData> dic = (Dictionary<string, binData>)Common.DeepClone(dataDic);

                        binData binData = null;
                        foreach (string key in dic.Keys)
                        {
                            binData = dic[key];
                            if (binData != null)
                            {
                                if (binData.pLenth != 0 || binData.iLength != 0)
                                {
                                    // When prepostDic already holds this URL, the new body is
                                    // dropped, yet the binData is still removed below.
                                    if (!prepostDic.ContainsKey(binData.url))
                                    {
                                        prepostDic.Add(binData.url, binData.ToString());
                                    }
                                    if(dataDic.ContainsKey(key))
                                    {
                                        dataDic.Remove(key);
                                    }
                                }
                            }
                        }
                        dic = null;

                        // The whole of prepostDic, including entries loaded from the file, is
                        // written back, so the file holds every pending upload.
                        Dictionary<string, string> prepost = (Dictionary<string, string>)Common.DeepClone(prepostDic);
                        fs = new FileStream(temp, FileMode.Create);
                        byte[] lenKeyBuf;
                        byte[] keyBuf;
                        byte[] lenValueBuf;
                        byte[] valueBuf;
                        foreach (string key in prepost.Keys)
                        {
                            try {
                                // Writes the same length-prefixed layout that Load reads.
                                lenKeyBuf = BitConverter.GetBytes(key.Length);
                                keyBuf = Encoding.UTF8.GetBytes(key);
                                lenValueBuf = BitConverter.GetBytes(prepost[key].Length);
                                valueBuf = Encoding.UTF8.GetBytes(prepost[key]);
                                fs.Write(lenKeyBuf, 0, 4);
                                fs.Write(keyBuf, 0, keyBuf.Length);
                                fs.Write(lenValueBuf, 0, 4);
                                fs.Write(valueBuf, 0, valueBuf.Length);
                            }
                            catch {
                            }
                        }
                        fs.Flush();
                        fs.Close();
                        fs = null;
                        prepost.Clear();
                        prepost = null;

                        // The plain temporary file reaches path only after Common.DesCryptoFile
                        // reports success; otherwise the file at path stays as it was.
                        if (Common.DesCryptoFile(temp, lfk, phone))
                        {
                            File.Copy(temp, path, true);
                        }
                    }
                    catch
                    {
                        if (fs != null)
                        {
                            fs.Close();
                        }
                    }
                    File.Delete(temp);
                }
                catch
                {
                }
            }

            /// <summary>
            /// Builds a plain query string of the given values plus the current time and a from
            /// value; each value goes through HtmlEncode.
            /// </summary>
            public static string MakeParams(string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid)
            {
                cmd = HttpUtility.HtmlEncode(cmd);
                src = HttpUtility.HtmlEncode(src);
                srcver = HttpUtility.HtmlEncode(srcver);
                phone = HttpUtility.HtmlEncode(phone);
                psys = HttpUtility.HtmlEncode(psys);
                pver = HttpUtility.HtmlEncode(pver);
                uniqueid = HttpUtility.HtmlEncode(uniqueid);
                string timestamp, from, path;
                DateTime dt = DateTime.Now;
                timestamp = HttpUtility.HtmlEncode(dt.ToString());
                from = string.Empty;
                try
                {
                    // from is the text of Codes\Tqwavlib.dll under the application base directory
                    // with tabs, line breaks and spaces removed; it stays empty when the file is
                    // missing or unreadable.
                    path = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\') + "\\Codes\\Tqwavlib.dll";
                    if (File.Exists(path))
                    {
                        using (StreamReader strReader = new StreamReader(path))
                        {
                            from = strReader.ReadToEnd();
                            from = from.Replace("\t", "").Replace("\r", "").Replace("\n", "").Replace(" ", "");
                            from = HttpUtility.HtmlEncode(from);
                        }
                    }
                }
                catch
                {
                }
                return string.Format("cmd={0}&src={1}&srcver={2}&phone={3}&psys={4}&pver={5}&uniqueid={6}&timestamp={7}&from={8}", cmd, src, srcver, phone, psys, pver, uniqueid, timestamp, from);
            }
            /// <summary>
            /// Encrypts paramStr with the key and IV at index key and appends it as
            /// s=key&amp;i=ciphertext; a key outside 0 to 9 returns url unchanged.
            /// </summary>
            public static string MakeUrl(string url, int key, string paramStr)
            {
                if (key < 0 || key > 9)
                {
                    return url;
                }
                string u = url;
                try
                {
                    paramStr = Common.EncryptDES(paramStr, keyArray[key], ivArray[key]);
                    paramStr = string.Format("s={0}&i={1}", key, paramStr);
                    if (url.IndexOf("?") == -1)
                    {
                        u = u + "?" + paramStr;
                    }
                    else if (url.IndexOf("?") == (url.Length - 1))
                    {
                        u = u + paramStr;
                    }
                    else
                    {
                        u = u + "&" + paramStr;
                    }
                }
                catch
                {
                    // Any failure in encryption falls back to the bare url.
                    u = url;
                }
                return u;
            }
            public static void Open(string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid)
            {
                Open(string.Empty, cmd, src, srcver, phone, psys, pver, uniqueid);
            }
            /// <summary>
            /// Sends one immediate GET with a freshly picked key, with none of the buffering,
            /// saving or retrying used by Read and Update.
            /// </summary>
            public static void Open(string url, string cmd, string src, string srcver, string phone, string psys, string pver, string uniqueid)
            {
                if (string.IsNullOrEmpty(url))
                {
                    url = defaultUrl;
                }
                int key = 0;
                Random o = new Random(Guid.NewGuid().GetHashCode());
                key = o.Next(10);
                string u = MakeUrl(url, key, MakeParams(cmd, src, srcver, phone, psys, pver, uniqueid));
                Common.HttpGet(u);
            }
        }
    }
}
