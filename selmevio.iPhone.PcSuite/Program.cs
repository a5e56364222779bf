using System;
using System.Windows.Forms;

namespace selmevio.iPhone.PcSuite
{
    static class Program
    {
        /// <summary>
        /// 程序入口：显示主窗口
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new MainForm(args));
        }
    }
}
