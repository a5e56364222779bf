using System;
using System.IO;

namespace MobileSpaceUrlTaker
{
    /// <summary>
    /// 91mobile:// 地址的接收程序：浏览器按 WebCmdReg 的注册（"MobileSpaceUrlTaker.exe" "%1"）把网站命令的地址交给它，
    /// 它把地址原样写成临时目录 91Share 中的一个新 .i 文件，主程序的 WebCmdHandler 读取执行。
    /// </summary>
    internal static class Program
    {
        private static void Main(string[] args)
        {
            if (args.Length > 0)
            {
                string folder = Path.Combine(Path.GetTempPath(), "91Share");
                string file = Path.Combine(folder, Guid.NewGuid().ToString("N"));
                Directory.CreateDirectory(folder);
                // 写完再改成 .i，WebCmdHandler 不会读到写了一半的命令
                File.WriteAllText(file, args[0]);
                File.Move(file, file + ".i");
            }
        }
    }
}
