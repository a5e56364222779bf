/*
 * Holds a vCard as an ArrayList of VNode entries and reads or writes it. loadFileReplaceStruct
 * replaces the list with nodes parsed by VFileReader. loadVCardString keeps the existing nodes and
 * refills their values by regex searches over raw text, so it only has an effect after the list
 * has been filled. writeVCardString and writeVCardFile turn the nodes back into lines, and VNode
 * is the plain holder of name, parameters and value.
 */
using System;
using System.Collections;
using System.IO;
using System.Text.RegularExpressions;
using System.Text;

namespace MobileSyncGuide
{
    public class vCard
    {
        public ArrayList alVcard = new ArrayList();
        private string regexFilter = string.Empty;
        public vCard()
        {
            // Alternation of property names used as a lookahead: a parameterized value ends just
            // before the next CRLF that starts with one of these.
            regexFilter = "X-|item|FN|N:|NICKNAME|PHOTO|BDAY|ADR|LABEL|TEL|EMAIL"
                            + "|MAILER|TZ|GEO|TITLE|ROLE|LOGO|AGENT|ORG|CATEGORIES"
                            + "|NOTE|PRODID|REV|SORT-STRING|SOUND|URL|UID|VERSION|CLASS"
                            + "|KEY|SOURCE|NAME|PROFILE|BEGIN|END";
        }

        public bool loadFileReplaceStruct(string fileParth)
        {
            if (File.Exists(fileParth))
            {
                // The file is read with the system default code page.
                using (StreamReader sr = new StreamReader(fileParth,Encoding.Default))
                {
                    VFileReader fr = new VFileReader();
                    alVcard = fr.readVNodes(sr.ReadToEnd());
                    return true;
                }
            }
            return false;
        }
        public bool loadVCardFile(string fileParth)
        {
            if (File.Exists(fileParth))
            {
                using (StreamReader sr = new StreamReader(fileParth, Encoding.Default))
                {
                    // Returns whatever loadVCardString returns, which is always true once the file
                    // exists, even if no node matched.
                    return loadVCardString(sr.ReadToEnd());
                }
            }
            return false;
        }

        public bool loadVCardString(string fileString)
        {
            // IgnorePatternWhitespace makes the spaces inside the patterns below carry no meaning,
            // so they only separate pieces.
            RegexOptions options1 = RegexOptions.Multiline | RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace;
            for (int i = 0; i < alVcard.Count; i++)
            {
                VNode vnode = (VNode)alVcard[i];
                string NameRegex;
                if (vnode.Parameters == null)
                {
                    // Only the first node may match at the very start of the text; later nodes
                    // must follow a newline.
                    if (i == 0)
                        NameRegex = @"(?<strElement>(" + vnode.NodeName + "))"
                                                + @"   (:(?<strValue>[^\n\r]*))";
                    else
                        NameRegex = @"(\n(?<strElement>(" + vnode.NodeName + ")))"
                                + @"   (:(?<strValue>[^\n\r]*))";
                }
                else
                {
                    NameRegex = @"(\n(?<strElement>(" + vnode.NodeName + ")) ";
                    for (int j = 0; j < vnode.Parameters.Length; j++)
                    {
                        if (j == 0)
                            NameRegex = NameRegex + @"(;*(?<strAttr0>(" + vnode.Parameters[j].Trim() + ")))* ";
                        else
                            NameRegex = NameRegex
                                        + @"(;(?<strAttr" + j + @">("
                                        + vnode.Parameters[j].Trim() + @")))*  ";
                    }
                    // The value is matched lazily, optionally after a CRLF, up to the lookahead.
                    // For example, in "\nNOTE;X:abc\r\nTEL:1" the NOTE value is "abc".
                    NameRegex = NameRegex
                        + @"(;[^:]*)*  (:(\r\n)?"
                        + @"(?<strValue>(.|\n)*?(?=(\r\n(" + this.regexFilter + "))))))";
                }
                Regex rgx3 = new Regex(NameRegex, options1);
                Match m3 = rgx3.Match(fileString);
                if (m3.Success)
                {
                    // A node whose pattern finds no match keeps its previous value.
                    vnode.NodeValue = m3.Groups["strValue"].Value;
                }

            }
            return true;
        }

        public string writeVCardString()
        {
            string output = string.Empty;
            for (int i = 0; i < alVcard.Count; i++)
            {
                VNode vnode = (VNode)alVcard[i];
                // Nodes with an empty value are skipped; each written node ends with CRLF.
                if (vnode.NodeValue != string.Empty)
                    output = output + vnode.ToString() + "\r\n";
            }
            return output;
        }

        public bool writeVCardFile(string filePath)
        {
            try
            {
                FileInfo fi = new FileInfo(filePath);
                DirectoryInfo di = fi.Directory;
                if (!di.Exists)
                    di.Create();

                // Picks the first free name. If "a.vcf" exists it tries "a_1.vcf", then cuts at
                // the last '_' to try "a_2.vcf", and so on. Any exception, such as a name without
                // '.', returns false.
                int i = 1;
                while (true)
                {
                    if (File.Exists(filePath))
                    {
                        if (i == 1)
                            filePath = filePath.Remove(filePath.LastIndexOf('.')) + "_" + i + ".vcf";
                        else
                            filePath = filePath.Remove(filePath.LastIndexOf('_')) + "_" + i + ".vcf";

                        i++;
                    }
                    else
                    {
                        using (StreamWriter sw = new StreamWriter(filePath, false, Encoding.Default))
                        {
                            // 开始写入
                            sw.Write(writeVCardString());
                            // 清空缓冲区
                            sw.Flush();
                        }
                        return true;
                    }
                }
            }
            catch
            {
                return false;
            }
        }
    }
    public class VNode
    {
        public string NodeName = string.Empty;
        public string NodeValue = string.Empty;
        public string[] Parameters = null;
        public VNode(string nodeName)
        {
            NodeName = nodeName;
        }
        public VNode(string nodeName, string[] parameters)
        {
            NodeName = nodeName;
            Parameters = parameters;
        }
        public VNode(string nodeName, string nodeValue)
        {
            NodeName = nodeName;
            NodeValue = nodeValue;
        }
        public VNode(string nodeName, string[] parameters, string nodeValue)
        {
            NodeName = nodeName;
            Parameters = parameters;
            NodeValue = nodeValue;
        }
        /// <summary>
        /// Writes "NAME;p1;p2:value", for example "TEL;CELL:123", and returns an empty string when
        /// the name or value is blank after trimming.
        /// </summary>
        public override string ToString()
        {
            if (NodeName.Trim() != string.Empty && NodeValue.Trim() != string.Empty)
            {
                if (Parameters != null)
                {
                    string node = NodeName;
                    foreach (string str in Parameters)
                    {
                        node = node + ";" + str;
                    }
                    node = node + ":" + NodeValue;
                    return node;
                }
                return NodeName + ":" + NodeValue;
            }
            return string.Empty;
        }

    }

}
