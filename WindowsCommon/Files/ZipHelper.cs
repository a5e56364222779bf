/*
 * Static helpers that unpack zip archives with SharpZipLib's FastZip and create or remove folders.
 * Text-encoding detection is passed straight through to another library.
 */
using System;
using System.IO;
using System.Text;
using ICSharpCode.SharpZipLib.Zip;

namespace WindowsCommon.Files
{
    /// <summary>
    /// 电子书（.ndz/.zip）的解压和临时文件夹
    /// </summary>
    public static class ZipHelper
    {
        /// <summary>
        /// 文本文件的编码（按字节顺序标记，没有时为系统默认编码）
        /// </summary>
        public static Encoding CheckEncoding(string file)
        {
            return PriviZo.SDK.Utility.Common.CheckEncoding(file);
        }

        /// <summary>
        /// 文件夹不存在时创建
        /// </summary>
        public static void CheckFolder(string path)
        {
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }
        }

        /// <summary>
        /// 把 zip 文件解压到 path（保留目录结构，覆盖同名文件）
        /// </summary>
        public static void unzip(string zipFile, string path)
        {
            // The target folder is created first so that the extraction has somewhere to write.
            CheckFolder(path);
            new FastZip().ExtractZip(zipFile, path, null);
        }

        /// <summary>
        /// 删除文件夹和其中的一切；删不掉的留下
        /// </summary>
        public static void ClearFolder(string path)
        {
            // A null, empty or missing path does nothing. The recursive delete below also removes
            // subfolders. Any failure, such as a locked file, is only written to the console, and
            // whatever was not yet deleted stays.
            if (string.IsNullOrEmpty(path) || !Directory.Exists(path))
            {
                return;
            }
            try
            {
                Directory.Delete(path, true);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }
    }
}
