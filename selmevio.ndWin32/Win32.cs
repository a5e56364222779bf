/*
 * Extracts archives with SharpCompress. Both public methods call the same routine, and
 * ArchiveFactory.Open detects the format from the file, so either method accepts any format the
 * library can open.
 */
using System;
using SharpCompress.Archives;
using SharpCompress.Common;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 解压安装包（SharpCompress）
    /// </summary>
    public static class Win32
    {
        /// <summary>
        /// 把 zip 文件解压到 destFolder（保留目录结构）；失败时返回 false
        /// </summary>
        public static bool UnZip(string destFolder, string zipFile)
        {
            return Extract(destFolder, zipFile);
        }

        /// <summary>
        /// 把 rar 文件解压到 destFolder（保留目录结构）；失败时返回 false
        /// </summary>
        public static bool UnRAR(string destFolder, string rarFile)
        {
            return Extract(destFolder, rarFile);
        }

        private static bool Extract(string destFolder, string archiveFile)
        {
            try
            {
                // The folder is created first, including any missing parents; nothing happens if
                // it already exists.
                System.IO.Directory.CreateDirectory(destFolder);
                using (IArchive archive = ArchiveFactory.Open(archiveFile))
                {
                    // Full entry paths are kept and existing files are replaced.
                    archive.WriteToDirectory(destFolder, new ExtractionOptions { ExtractFullPath = true, Overwrite = true });
                }
                return true;
            }
            catch (Exception)
            {
                // Any exception, including a missing or corrupt archive, gives false; files
                // written before the failure stay on disk.
                return false;
            }
        }
    }
}
