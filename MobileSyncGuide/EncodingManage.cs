/*
 * Static helpers that turn quoted-printable and Base64 field values from vCard text back into
 * strings. DeCodeQP walks the text one character at a time, copying plain characters and expanding
 * each "=XX" escape. DecodeBase64 converts the decoded bytes as UTF-8.
 */
using System;
using System.Text;

namespace MobileSyncGuide
{
    public class EncodingManage
    {
        //类用全静态方法

        /// <summary>
        /// 解码QP编码
        /// </summary>
        public static string DeCodeQP(string source)
        {
            //解码QP
            source = source.Replace("=\r\n", "");//Nokia
            // Soft line breaks are already removed, so each remaining '=' must be followed by two
            // hex digits; otherwise Substring or the hex conversion throws.
            int srclen = source.Length;
            string dest = string.Empty;
            //3d 73 78 2e   =sx.
            int i = 0;
            while (i < srclen)
            {
                String tmpstr = source.Substring(i, 1);
                if (tmpstr == "=")
                {
                    //3d 73 78 2e   =sx.
                    int tmp = Convert.ToInt32(source.Substring(i + 1, 2), 16);
                    // Escapes below 127 become one character each. For example, "=41" gives 'A'
                    // and advances three characters. Higher bytes are passed to the system default
                    // code page.
                    if (Convert.ToInt32(tmp.ToString(), 10) < 127)
                    {
                        dest += ((char)tmp).ToString();
                        i = i + 3;
                    }
                    else//对汉字码的特殊处理
                    {
                        //读三个字符合成二进制一起解码  since 2005-8-18 fixed.
                        //三星是=CA=D2,十分符合规则
                        //黑莓是=CB=D5!
                        if (i + 6 <= srclen && source[i + 3] == '=')
                        {
                            // When another escape follows directly, both bytes are decoded
                            // together so a two-byte character is not split; a lone high byte is
                            // decoded by itself.
                            dest = dest + Encoding.Default.GetString(new byte[] { Convert.ToByte(source.Substring(i + 1, 2), 16), Convert.ToByte(source.Substring(i + 4, 2), 16) });
                            i = i + 6;
                        }
                        else
                        {
                            dest = dest + Encoding.Default.GetString(new byte[] { Convert.ToByte(source.Substring(i + 1, 2), 16) });
                            i = i + 3;
                        }
                    }
                }
                else
                {
                    dest += tmpstr;
                    i++;
                }
            }
            return dest;
        }
        /// <summary>
        /// 解码Base64编码
        /// </summary>
        public static string DecodeBase64(string code)//for NEC N840
        {
            string decode = "";
            // This conversion is outside the try, so malformed Base64 throws to the caller; only a
            // failure in the UTF-8 step falls back to the undecoded input.
            byte[] bytes = Convert.FromBase64String(code);
            try
            {
                decode = Encoding.UTF8.GetString(bytes);
            }
            catch
            {
                decode = code;
            }
            return decode;
        }


      
    }
}
