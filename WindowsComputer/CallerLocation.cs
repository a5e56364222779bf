//使用SQLite存储数据库
//数据库文件里面包含CallerLocView
using System;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Security.Cryptography;
namespace WindowsComputer
{
    /// <summary>
    /// Singleton that unpacks a bundled SQLite database of caller locations into the temp folder on
    /// first use and answers lookups against it. The finalizer deletes that file, but Dispose
    /// suppresses the finalizer, so a disposed instance leaves it on disk.
    /// </summary>
    public class CallerLocation : IDisposable
    {
        private bool isDisposed  = false;
        public bool IsDisposed
        {
            set { isDisposed = value; }
            get { return isDisposed; }
        }        
        private static CallerLocation instance = null;
        /// <summary>
        /// Stays null when the database file is still absent after unpacking, or when any step of
        /// the constructor throws, since those exceptions are swallowed.
        /// </summary>
        private Mono.Data.Sqlite.SqliteConnection m_cnnDatabase;
        /// <summary>
        /// Name of the unpacked database file; the constructor checks for it to decide whether to
        /// unpack again, and the finalizer deletes it.
        /// </summary>
        private string strDBFile = ComputerFolder.Temp + @"CallerLoc";

        private CallerLocation()
        {
            try
            {
                string strTempFile1 = ComputerFolder.Temp + @"CallerLoc.tmp"; //数据库文件
                // An existing database file is reused as is, so the bundled resource is written
                // out and unzipped only when the file is missing.
                if (!File.Exists(strDBFile))
                {
                    using (FileStream fs = new FileStream(strTempFile1,
                        FileMode.Create, FileAccess.Write))
                    {
                        fs.Write(Properties.Resources.CallerLoc, 0, Properties.Resources.CallerLoc.Length);
                    }
                    if (File.Exists(strTempFile1))
                    {
                        // Unzipping into the temp folder is expected to produce the file named by
                        // strDBFile; the zip is then deleted, and the existence check below
                        // decides whether a connection is opened.
                        DataHelper.Instance.UnZip(strTempFile1, ComputerFolder.Temp);
                        File.Delete(strTempFile1);
                    }
                }
                if (File.Exists(strDBFile))
                {
                    string strConn = "Data Source=" + strDBFile + @";Version=3";
                    m_cnnDatabase = SQLiteClass.GetSQLiteConnection(strConn);
                }
            }
            catch
            { }
        }

        /// <summary>
        /// 类的唯一实例.
        /// </summary>
        public static CallerLocation Instance
        {
            get
            {
                // Created on first access and reused after that; the same object is returned even
                // after Dispose.
                if (instance == null)
                    instance = new CallerLocation();
                return instance;
            }
        }
        #region 函数
        /// <summary>
        /// 获取电话号码对应的归属地省，城市，区号,邮编等信息
        /// </summary>
        /// <param name="strNumber">国内电话号码</param>
        /// <returns>电话号码的详细地址</returns>
        public PhoneInLocation GetLocationInfo(string strNumber)
        {
            // Returned with its fields unset for null or empty input, for numbers that start with
            // neither 0 nor 1 after normalising, and when the query finds no row.
            PhoneInLocation pInfo = new PhoneInLocation();
            if (string.IsNullOrEmpty(strNumber))
            {
                return pInfo;
            }
            //进行电话号码的格式化
            strNumber = PhoneNumberFormat(strNumber, true);
            //查询数据库
            strNumber = GetNumberInDatabase(strNumber);
            string errInfo = string.Empty;
            // A 7-digit mobile key such as "1380013" and an area-code key such as "0755" go
            // through the same query; only the order of assigning the fields differs between the
            // branches.
            if (strNumber.StartsWith("1"))
            {
                System.Data.DataTable dt = SQLiteClass.ExecuteSQL(string.Format("Select code, location,post FROM CallerLocView WHERE number ='{0}'", strNumber), m_cnnDatabase, ref errInfo);
                if (dt != null && dt.Rows.Count > 0)
                {
                    // Each column is copied only when it is not DBNull, so a missing value leaves
                    // the matching field at its default.
                    if (!(dt.Rows[0]["code"] is System.DBNull))
                    {
                        pInfo.Code = dt.Rows[0]["code"].ToString();
                    }
                    if (!(dt.Rows[0]["post"] is System.DBNull))
                    {
                        pInfo.Post = dt.Rows[0]["post"].ToString();
                    }
                    if (!(dt.Rows[0]["location"] is System.DBNull))
                    {
                        pInfo.City = dt.Rows[0]["location"].ToString();
                    }
                }
            }
            else if (strNumber.StartsWith("0"))
            {
                //省市电话号码 
                System.Data.DataTable dt = SQLiteClass.ExecuteSQL(string.Format("Select code, location,post FROM CallerLocView WHERE number ='{0}'", strNumber), m_cnnDatabase, ref errInfo);
                if (dt != null && dt.Rows.Count > 0)
                {
                    if (!(dt.Rows[0]["code"] is System.DBNull))
                    {
                        pInfo.Code = dt.Rows[0]["code"].ToString();
                    }
                    if (!(dt.Rows[0]["location"] is System.DBNull))
                    {
                        pInfo.City = dt.Rows[0]["location"].ToString();
                    }
                    if (!(dt.Rows[0]["post"] is System.DBNull))
                    {
                        pInfo.Post = dt.Rows[0]["post"].ToString();
                    }
                }
            }
            return pInfo;
        }
        #region 工具
        /// <summary>
        /// 格式化
        /// </summary>
        private string PhoneNumberFormat(string telNum, bool isTrimPresixion)
        {
            string strTelNum = telNum;

            #region 去括弧、'-'及去空格
            // Keeps digits, '+', '&' and '^' and drops everything else, so "(0755) 1234-5678"
            // becomes "075512345678" while a leading "+86" survives for the prefix step.
            strTelNum = Regex.Replace(strTelNum, "[^0-9&^+]", "");
            #endregion
            string sTelNum = strTelNum;
            #region 去特殊前缀
            string[] trims =   // 特殊
            {
                "12593"     // 电信 
                ,"17909"    // 铁通 
                ,"79458"    // 中国电信 
                ,"11618"     //中国移动
                ,"197202"   // 中国移动
                ,"12591"
                ,"17911"
                ,"17951"
                ,"17996"
                ,"11808"
                ,"10131"    // 联通
                ,"10193"    // 联通
                ,"12520"    // 联通962
                ,"106"      // 短信
                ,"+86"
                ,"+852"
                ,"+886"
                ,"+853"
                ,"+1"    // 美加
                ,"+7"    //俄罗斯
                ,"+44"   // 英国
                ,"+61"   // 澳大利亚
            };
            // Only the first matching prefix, in array order, is removed, e.g. "1259313800138000"
            // becomes "13800138000"; a number with no listed prefix comes back unchanged.
            strTelNum = this.TrimStart(sTelNum, trims);

            #endregion
            return strTelNum;
        }
        /// <summary>
        /// 按照输入的字符数组过滤电话前缀
        /// </summary>
        /// <param name="str">电话号码</param>
        /// <param name="trimString">需过滤掉的字符数组</param>
        /// <returns>过滤后的电话号码</returns>
        private string TrimStart(string str, string[] trimString)
        {
            string strReturn = str;
            foreach (string s in trimString)
            {
                // Only one prefix is removed: the method returns as soon as a match is found. The
                // input is lowered before matching, which has no effect on the digits and symbols
                // that survive formatting.
                if (str.ToLower().StartsWith(s))
                {
                    strReturn = str.Substring(s.Length);
                    return strReturn;
                }
            }
            return strReturn;
        }

        /// <summary>
        /// 根据数据库以0和1开头的电话号码，截取关键部分
        /// </summary>
        private string GetNumberInDatabase(string Number)
        {
            // Only the empty string is handled here; a null argument would throw at the StartsWith
            // calls below.
            if (Number == string.Empty)
            {
                return string.Empty;
            }
            if (Number.StartsWith("0"))
            {
                char tmp = '0';
                // The second digit selects the area-code length: "01012345678" has '1' (below '3')
                // and gives the 3-digit key "010", while "07551234567" has '7' and gives "0755".
                if (Number.Length > 2)
                {
                    tmp = Number.Substring(1, 1).ToCharArray()[0];
                }
                // When the second digit is '0', or the number has at most two characters, neither
                // branch applies and the number is returned untouched.
                if (tmp != '0' && tmp < '3')
                {
                    if (Number.Length > 3)
                    {
                        Number = Number.Substring(0, 3);
                    }
                }
                else if (tmp != '0' && tmp >= '3')
                {
                    if (Number.Length > 4)
                    {
                        Number = Number.Substring(0, 4);
                    }
                }
            }
            else if (Number.StartsWith("1"))
            {
                // Mobile numbers are keyed by their first seven digits, e.g. "13800138000" gives
                // "1380013"; shorter numbers are returned whole.
                if (Number.Length > 7)
                {
                    Number = Number.Substring(0, 7);
                }
            }
            return Number;
        }
        #endregion
        #endregion

        #region IDisposable 成员

        /// <summary>
        /// 析构方法
        /// </summary> 
        ~CallerLocation()
        {
            // The finalizer passes false, so the connection is left alone here and only the
            // database file is deleted, with any failure ignored.
            InternalDispose(false);
            try
            {
                System.IO.File.Delete(strDBFile);
            }
            catch
            { }
        }

        // <summary>
        /// 实现IDisposable中的Dispose方法
        /// </summary> 
        public void Dispose()
        {
            // Passing true both closes the connection and suppresses the finalizer, so after
            // Dispose the database file is not deleted.
            InternalDispose(true);
        }
        protected void InternalDispose(bool disposing)
        {
            if (disposing)
            {
                // Suppressing finalization here stops the finalizer from running later, which is
                // also what deletes the database file.
                System.GC.SuppressFinalize(this);
            }
            // 释放数据库。From the finalizer the connection is left to its own finalizer, which may
            // have run already.
            if (disposing && m_cnnDatabase != null)
            {
                m_cnnDatabase.Close();
                m_cnnDatabase.Dispose();
            }
        }

        #endregion
        /// <summary>
        /// 获取文件的MD5码数据
        /// </summary>
        public static string GetMD5Hash(string pathName)
        {
            string sHash="";
            string strHashData = "";
            byte[] arrbytHashValue;
            FileStream oFileStream = null;
            MD5CryptoServiceProvider oMD5Hasher = new MD5CryptoServiceProvider();
            try
            {
                // Opened read-only and closed by the using block before the hash bytes are
                // formatted.
                using (oFileStream = new FileStream(pathName, FileMode.Open, FileAccess.Read))
                {
                    arrbytHashValue = oMD5Hasher.ComputeHash(oFileStream);//计算指定Stream 对象的哈希值
                }
                strHashData = System.BitConverter.ToString(arrbytHashValue);//由以连字符分隔的十六进制对构成的String，其中每一对表示value 中对应的元素；例如“F-2C-4A”
                // Removing the hyphens leaves a 32-character uppercase hex string for the 16-byte
                // MD5 value.
                strHashData = strHashData.Replace("-", "");
                sHash = strHashData;
            }
            catch (Exception ex)
            {
                // Any failure, such as a missing or locked file, is shown in a message box, and
                // the method returns an empty string rather than throwing.
                MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                sHash = "";
            }
            return sHash;

        }

    }
}
