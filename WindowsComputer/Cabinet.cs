/*
 * Finds the name a Windows Mobile CAB package installs under by running the external cabextract
 * program into a fresh temporary folder. InstallName first extracts _setup.xml and reads its
 * AppName parameter. If no such file comes out, it extracts a *.000 file and reads the provider
 * and program names from its binary header. Any failure gives an empty string, and the temporary
 * folder is removed afterwards in every case, ignoring errors from that removal.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Xml;

namespace WindowsComputer
{
    /// <summary>
    /// Windows Mobile 的 CAB 安装包。The setup data is read from the CAB through Debian's
    /// cabextract: _setup.xml (Windows Mobile 5 and later) or the binary *.000 file (the "MSCE"
    /// header of earlier versions).
    /// </summary>
    public class Cabinet
    {
        private readonly string fileName;

        /// <param name="fileName">电脑上的 CAB 文件</param>
        public Cabinet(string fileName)
        {
            this.fileName = fileName;
        }

        /// <summary>
        /// 程序安装后在手机上的名称（"厂商 程序名"，手机的"删除程序"里显示的名称）；读不出时为空字符串
        /// </summary>
        public string InstallName
        {
            get
            {
                // A new GUID in "N" form gives each call its own folder, so the pattern search
                // cannot pick up files extracted for another call.
                string folder = ComputerFolder.Temp + Guid.NewGuid().ToString("N") + @"\";
                try
                {
                    Directory.CreateDirectory(folder);
                    string xml = Extract(folder, "_setup.xml");
                    if (xml != null)
                    {
                        return ReadSetupXml(xml);
                    }
                    // This is tried only when no _setup.xml was extracted.
                    string setup = Extract(folder, "*.000");
                    if (setup != null)
                    {
                        return ReadSetup000(File.ReadAllBytes(setup));
                    }
                }
                catch
                {
                }
                finally
                {
                    try
                    {
                        Directory.Delete(folder, true);
                    }
                    catch
                    {
                    }
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// 从 CAB 中解出名称符合 pattern 的文件到 folder，返回解出的第一个文件，没有时返回 null
        /// </summary>
        private string Extract(string folder, string pattern)
        {
            using (Process p = new Process())
            {
                p.StartInfo.FileName = "cabextract";
                // -F limits extraction to names matching the pattern and -d sets the output
                // folder. Both paths are made absolute and quoted so spaces in them survive.
                p.StartInfo.Arguments = string.Format("-q -F \"{0}\" -d \"{1}\" \"{2}\"", pattern, Path.GetFullPath(folder), Path.GetFullPath(fileName));
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.RedirectStandardOutput = true;
                p.StartInfo.RedirectStandardError = true;
                p.Start();
                // Both redirected streams are read to the end before waiting, so the child process
                // cannot block on a full pipe.
                p.StandardOutput.ReadToEnd();
                p.StandardError.ReadToEnd();
                p.WaitForExit();
            }
            // Success is judged from what landed in the folder, not from the exit code. When
            // several files match, the first one GetFiles returns is used.
            string[] files = Directory.GetFiles(folder, pattern);
            return files.Length > 0 ? files[0] : null;
        }

        /// <summary>
        /// _setup.xml 中 Install 节的 AppName
        /// </summary>
        private static string ReadSetupXml(string file)
        {
            XmlDocument doc = new XmlDocument();
            // With no resolver, Load does not fetch external DTDs or entities the file refers to.
            doc.XmlResolver = null;
            doc.Load(file);
            XmlElement parm = doc.SelectSingleNode("//characteristic[@type='Install']/parm[@name='AppName']") as XmlElement;
            // A missing element gives an empty string rather than null.
            return parm == null ? string.Empty : parm.GetAttribute("value").Trim();
        }

        /// <summary>
        /// *.000 文件：以 "MSCE" 开头的 100 字节文件头，第 84 字节起依次是程序名和厂商
        /// 字符串（以 0 结尾）在文件中的偏移和长度（各 2 字节）
        /// </summary>
        private static string ReadSetup000(byte[] data)
        {
            if (data.Length < 100 || Encoding.ASCII.GetString(data, 0, 4) != "MSCE")
            {
                return string.Empty;
            }
            // Each offset and length is a 16-bit value read with BitConverter, which uses the
            // machine's byte order.
            string appName = ReadString(data, BitConverter.ToUInt16(data, 84), BitConverter.ToUInt16(data, 86));
            string provider = ReadString(data, BitConverter.ToUInt16(data, 88), BitConverter.ToUInt16(data, 90));
            // Trim removes the joining space when either part is empty; provider "" and program
            // "Notes" give "Notes".
            return (provider + " " + appName).Trim();
        }

        private static string ReadString(byte[] data, int offset, int length)
        {
            // A range reaching past the end of the data gives an empty string instead of an
            // exception.
            if (offset + length > data.Length)
            {
                return string.Empty;
            }
            // The bytes are decoded with the default encoding, and trailing zero bytes are removed
            // before whitespace is trimmed.
            return Encoding.Default.GetString(data, offset, length).TrimEnd('\0').Trim();
        }
    }
}
