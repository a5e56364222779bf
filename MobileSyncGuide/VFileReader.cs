/*
 * Splits vCard-style text into a list of VNode objects. readVNodes groups physical lines into
 * logical entries, and getVNode separates each entry into name, parameters and value. It then
 * strips an "itemN." prefix from the name and "TYPE=" from the parameters, and decodes
 * quoted-printable or Base64 values named by the parameters.
 */
using System;
using WindowsMobile;
using System.Collections;

namespace MobileSyncGuide
{
    public class VFileReader
    {
        //读入VFile字符串
        public ArrayList readVNodes(string fileString)
        {
            // Empty lines are dropped, so blank lines never form entries.
            string[] strs = fileString.Split(new string[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
            ArrayList al = new ArrayList();
            for (int i = 0; i < strs.Length; i++)
            {
                string tmp = strs[i];
                int j;
                // A line without ':' is a continuation and is appended with its CRLF to the
                // current entry; i then resumes at the next line that has one.
                for (j = i + 1; j < strs.Length; j++)
                {
                    if (strs[j].Contains(":"))
                        break;
                    else
                        tmp = tmp + "\r\n" + strs[j];
                }
                i = j - 1;
                al.Add(getVNode(tmp));
            }
            return al;
        }
        private VNode getVNode(string nodeString)
        {
            string nodeName = string.Empty;
            string nodeValue = string.Empty;
            string[] parms = null;

            // Every entry, including the first line of the text, must contain ':', or Remove(-1)
            // throws. For example, "TEL;TYPE=CELL:123" gives name "TEL", parameters ["CELL"] and
            // value "123". Only the first ':' splits, so later colons stay in the value.
            nodeValue = nodeString.Substring(nodeString.IndexOf(":") + 1);
            nodeString = nodeString.Remove(nodeString.IndexOf(":"));
            if (nodeString.Contains(";"))
            {
                string parameter = nodeString.Substring(nodeString.IndexOf(";"));
                nodeName = nodeString.Remove(nodeString.IndexOf(";"));
                // The parameter part starts with ';', so the leading empty entry is dropped by
                // RemoveEmptyEntries.
                parms = parameter.Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries);
            }
            else
            {
                nodeName = nodeString;
            }
            string[] parms1 = removeType(parms);
            VNode vnode = new VNode(removeItem(nodeName), parms1, DecodeString(parms1, nodeValue));
            return vnode;
        }

        private string removeItem(string NodeName)
        {
            // For example, "item1.EMAIL" becomes "EMAIL"; the prefix test ignores case.
            if (NodeName.ToLower().StartsWith("item") && NodeName.Contains("."))
            {
                NodeName = NodeName.Substring(NodeName.IndexOf(".") + 1);
            }
            return NodeName;
        }

        private string[] removeType(string[] parms)
        {
            if (parms == null)
                return null;

            // Changes the given array in place; entries without "TYPE=" keep their untrimmed text.
            for (int i = 0; i < parms.Length; i++)
            {
                string tParm = parms[i].Trim();
                if (tParm.ToLower().StartsWith("type="))
                {
                    parms[i] = tParm.Substring(5);
                }
            }
            return parms;
        }

        private string DecodeString(string[] parms, string strValue)
        {
            if (parms == null)
                return strValue;

            bool base64Syntax = false;
            bool qpSyntax = false;
            foreach (string parm in parms)
            {
                switch (parm.ToUpper().Trim())
                {
                    case "ENCODING=QUOTED-PRINTABLE":
                        qpSyntax = true;
                        break;
                    case "QUOTED-PRINTABLE":
                        qpSyntax = true;
                        break;
                    case "ENCODING=BASE64":
                        base64Syntax = true;
                        break;
                    case "BASE64":
                        base64Syntax = true;
                        break;
                    default:
                        break;
                }
            }

            // Each ';'-separated component is decoded separately, Base64 first when both encodings
            // are flagged. The pieces are rejoined with a ';' after each, so "a;b" comes back as
            // "a;b;".
            string[] values = strValue.Split(';');

            try
            {
                if (base64Syntax) //base64编码解码
                {
                    for (int j = 0; j < values.Length; j++)
                    {
                        if (values[j].Trim() != string.Empty)
                            values[j] = EncodingManage.DecodeBase64(values[j]);
                    }
                }

                if (qpSyntax) //QP编码解码
                {
                    for (int j = 0; j < values.Length; j++)
                    {
                        if (values[j].Trim() != string.Empty)
                            values[j] = EncodingManage.DeCodeQP(values[j]);
                    }
                }

                if (qpSyntax || base64Syntax)
                {
                    string strDecode = string.Empty;
                    foreach (string str in values)
                    {
                        strDecode = strDecode + str + ";";
                    }

                    return strDecode;
                }
            }
            catch { ;}

            // Reached when no encoding is named or when decoding threw; the value is returned
            // unchanged.
            return strValue;
        }
    }
}
