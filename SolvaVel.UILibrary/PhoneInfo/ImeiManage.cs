/*
 * Looks up a phone's model name and picture by IMEI. It first reads files cached in a local folder
 * and otherwise queries a web page, saving that answer for next time. BeginGetImeiInfo runs the
 * lookup on a background thread and passes the result, or null, to getFinish handlers on that
 * thread. Paths are built by plain concatenation of folder and IMEI, so the folder must end with a
 * path separator.
 */
using System;
using System.IO;
using System.Net;
using System.Threading;
using WindowsComputer;

namespace SolvaVel.UILibrary.PhoneInfo
{
    /// <summary>
    /// 手机型号和照片
    /// </summary>
    public class ImeiInfo
    {
        public string PhoneType = string.Empty;
        public byte[] ImgData;
    }

    /// <summary>
    /// 按 IMEI 查询手机型号和照片：查询页 url?imei=... 返回 "PhoneType=型号" 和 "Image=照片地址" 两行；
    /// 结果存在本地目录（imei.txt 为型号，imei.img 为照片），下次先从本地取。
    /// </summary>
    public class ImeiManage
    {
        public delegate void ImeiGetFinishedHandler(ImeiInfo info);

        public event ImeiGetFinishedHandler getFinish;

        private readonly string m_Folder;
        private readonly string m_Imei;
        private readonly string m_Url;

        public ImeiManage(string folder, string imei, string url)
        {
            m_Folder = folder;
            m_Imei = imei;
            m_Url = url;
        }

        /// <summary>
        /// 在后台线程查询，完成时触发 getFinish（查不到时参数为 null）
        /// </summary>
        public void BeginGetImeiInfo()
        {
            new Thread(() =>
            {
                // The local cache wins, so the web is queried only when the IMEI is empty or no
                // cached model file exists.
                ImeiInfo info = GetLocalImageInfo(m_Folder, m_Imei) ?? GetWebInfo();
                if (getFinish != null)
                {
                    getFinish(info);
                }
            }) { IsBackground = true }.Start();
        }

        public static ImeiInfo GetLocalImageInfo(string imei)
        {
            return GetLocalImageInfo(ComputerFolder.Imei, imei);
        }

        private static ImeiInfo GetLocalImageInfo(string folder, string imei)
        {
            string text = folder + imei + ".txt";
            // Only the model file decides a cache hit; a missing picture file just leaves ImgData
            // null.
            if (string.IsNullOrEmpty(imei) || !File.Exists(text))
            {
                return null;
            }
            ImeiInfo info = new ImeiInfo { PhoneType = File.ReadAllText(text).Trim() };
            if (File.Exists(folder + imei + ".img"))
            {
                info.ImgData = File.ReadAllBytes(folder + imei + ".img");
            }
            return info;
        }

        private ImeiInfo GetWebInfo()
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    ImeiInfo info = new ImeiInfo();
                    string image = null;
                    foreach (string line in client.DownloadString(m_Url + "?imei=" + Uri.EscapeDataString(m_Imei)).Split('\n'))
                    {
                        // Splits into at most two parts so a value containing '=' stays whole,
                        // e.g. "Image=a.jpg?x=1" gives "Image" and "a.jpg?x=1".
                        string[] pair = line.Trim().Split(new[] { '=' }, 2);
                        if (pair.Length == 2 && pair[0] == "PhoneType")
                        {
                            info.PhoneType = pair[1];
                        }
                        else if (pair.Length == 2 && pair[0] == "Image")
                        {
                            image = pair[1];
                        }
                    }
                    if (!string.IsNullOrEmpty(image))
                    {
                        info.ImgData = client.DownloadData(new Uri(new Uri(m_Url), image));
                        File.WriteAllBytes(m_Folder + m_Imei + ".img", info.ImgData);
                    }
                    // The model file is written even when PhoneType is empty, so the next lookup
                    // is a local hit with an empty model.
                    File.WriteAllText(m_Folder + m_Imei + ".txt", info.PhoneType);
                    return info;
                }
            }
            catch (WebException)
            {
                return null;
            }
        }
    }
}
