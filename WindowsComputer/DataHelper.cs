using ICSharpCode.SharpZipLib.Zip;

namespace WindowsComputer
{
    /// <summary>
    /// 数据文件处理
    /// </summary>
    public class DataHelper
    {
        private static readonly DataHelper instance = new DataHelper();

        private DataHelper()
        {
        }

        /// <summary>
        /// 类的唯一实例
        /// </summary>
        public static DataHelper Instance
        {
            get { return instance; }
        }

        /// <summary>
        /// 把 zip 文件解压到目录中（保留 zip 内的相对路径，同名文件被覆盖）
        /// </summary>
        /// <param name="zipFile">zip 文件</param>
        /// <param name="destFolder">目标目录</param>
        public void UnZip(string zipFile, string destFolder)
        {
            new FastZip().ExtractZip(zipFile, destFolder, null);
        }
    }
}
