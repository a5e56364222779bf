// Stand-in for the COM server "WScript.Shell" (Windows Script Host), which doesn't exist here.
// Not part of the product.
//
// Visual Basic's CreateObject("WScript.Shell") under Mono makes the class, among the assemblies
// in the program folder, whose ProgId attribute fits; this DLL beside the program plugs in there.
// It has what the program calls: WshShell.CreateShortcut, and the shortcut's TargetPath and Save.
// A shortcut here is a plain text file of "Name=Value" lines (not the Windows .lnk format);
// CreateShortcut reads an existing one back, as the real one does, and Save keeps what it read.
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Stubs.WScript
{
    /// <summary>
    /// The shell object: makes shortcut objects.
    /// </summary>
    [ProgId("WScript.Shell")]
    public class WshShell
    {
        /// <summary>
        /// The shortcut at pathLink, read from the file when it exists; nothing is written until Save.
        /// </summary>
        public object CreateShortcut(string pathLink)
        {
            return new WshShortcut(pathLink);
        }
    }

    /// <summary>
    /// A shortcut file.
    /// </summary>
    public class WshShortcut
    {
        private readonly List<KeyValuePair<string, string>> values = new List<KeyValuePair<string, string>>();

        public WshShortcut(string fullName)
        {
            FullName = fullName;
            if (File.Exists(fullName))
            {
                foreach (string line in File.ReadAllLines(fullName))
                {
                    int p = line.IndexOf('=');
                    if (p > 0)
                    {
                        Set(line.Substring(0, p), line.Substring(p + 1));
                    }
                }
            }
        }

        public string FullName { get; private set; }

        public string TargetPath
        {
            get { return Get("TargetPath"); }
            set { Set("TargetPath", value); }
        }

        public void Save()
        {
            List<string> lines = new List<string>();
            foreach (KeyValuePair<string, string> pair in values)
            {
                lines.Add(pair.Key + "=" + pair.Value);
            }
            File.WriteAllLines(FullName, lines.ToArray());
        }

        private string Get(string name)
        {
            foreach (KeyValuePair<string, string> pair in values)
            {
                if (pair.Key == name)
                {
                    return pair.Value;
                }
            }
            return "";
        }

        private void Set(string name, string value)
        {
            values.RemoveAll(pair => pair.Key == name);
            values.Add(new KeyValuePair<string, string>(name, value));
        }
    }
}
