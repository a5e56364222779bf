using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace PriviZo.SDK.Utility
{
    /// <summary>
    /// 按名称装载插件类、按名称调用其方法，以及把窗体放进面板
    /// </summary>
    public static class Common2
    {
        /// <summary>
        /// ndCallByName 的调用方式；两者都调用方法
        /// </summary>
        public enum enmCallType
        {
            Method,
            CallMethod
        }

        /// <summary>
        /// 从 dll 文件中找名称相同（不分大小写、忽略首尾空格）的第一个类，用 args 创建实例。
        /// 文件不存在、装载失败、没有这个类或没有匹配的构造函数时返回 null。
        /// </summary>
        public static object LoadClass(string dllfile, string className, object[] args)
        {
            try
            {
                if (!File.Exists(dllfile))
                {
                    return null;
                }
                Assembly asm = Assembly.LoadFrom(dllfile);
                foreach (Type tp in asm.GetTypes())
                {
                    if (tp.Name.ToLower().Trim() == className.ToLower().Trim())
                    {
                        return Activator.CreateInstance(tp, args);
                    }
                }
            }
            catch
            {
            }
            return null;
        }

        /// <summary>
        /// 按名称调用 obj 的方法，返回方法的返回值
        /// </summary>
        public static object ndCallByName(object obj, string procName, enmCallType callType, params object[] args)
        {
            return Interaction.CallByName(obj, procName, CallType.Method, args);
        }

        /// <summary>
        /// 把窗体作为子控件放进面板（不显示）；显示、位置和大小由调用者设置
        /// </summary>
        public static void AddForm2Panel(Form form, Control panel)
        {
            form.TopLevel = false;
            form.FormBorderStyle = FormBorderStyle.None;
            panel.Controls.Add(form);
        }
    }
}
