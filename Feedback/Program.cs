/*
 * Entry point that opens the feedback form only when the first argument is "2"; with any other
 * argument, or none, it exits without showing a window.
 */
using System;
using System.Windows.Forms;

namespace Feedback
{
    static class Program
    {
        /// <summary>
        /// 程序入口：参数 2 是主程序出错后的启动，显示错误报告
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            if (args.Length > 0 && args[0] == "2")
            {
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new FeedbackForm());
            }
        }
    }
}
