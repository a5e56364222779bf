/*
 * Late-bound helpers. LoadClass loads a DLL from a path and instantiates a type chosen by name,
 * and ndCallByName invokes a method chosen by name through Visual Basic's Interaction.CallByName.
 * PhoneNumberFormat normalises numbers for comparison, and AddForm2Panel hosts a form inside
 * another control.
 */
using System;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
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
                // The first match in GetTypes order wins; GetTypes throwing for a partly loadable
                // assembly, a null className and constructor errors all end in the catch and yield
                // null.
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
        /// 比较用的电话号码：只留数字、+、&amp;、^；isTrimPrefix 时再去掉第一个匹配的拨号前缀或国家码，
        /// 如 "+86 138-0013-8000" 得 "13800138000"
        /// </summary>
        public static string PhoneNumberFormat(string telNum, bool isTrimPrefix = false)
        {
            // Null becomes an empty string; spaces, dashes, brackets and letters are dropped.
            string number = Regex.Replace(telNum ?? string.Empty, "[^0-9&^+]", "");
            string[] prefixes = { "12593", "17909", "79458", "11618", "197202", "12591", "17911", "17951", "17996", "11808", "10131", "10193", "12520", "106", "+86", "+852", "+886", "+853", "+1", "+7", "+44", "+61" };
            // Prefixes are tried in list order and only the first match is removed, once; without
            // isTrimPrefix the filtered number is returned as is.
            foreach (string prefix in prefixes)
            {
                if (isTrimPrefix && number.StartsWith(prefix))
                {
                    return number.Substring(prefix.Length);
                }
            }
            return number;
        }

        /// <summary>
        /// 按名称调用 obj 的方法，返回方法的返回值
        /// </summary>
        public static object ndCallByName(object obj, string procName, enmCallType callType, params object[] args)
        {
            // Resolved at run time; a missing method or a wrong argument count throws to the
            // caller.
            return Interaction.CallByName(obj, procName, CallType.Method, args);
        }

        /// <summary>
        /// 把窗体作为子控件放进面板并显示，窗体的 Load 随即执行；位置、大小和之后的显示由调用者设置
        /// </summary>
        public static void AddForm2Panel(Form form, Control panel)
        {
            // TopLevel must be false before the form is added, since a top-level form cannot
            // become a child control.
            form.TopLevel = false;
            form.FormBorderStyle = FormBorderStyle.None;
            panel.Controls.Add(form);
            form.Show();
        }
    }
}
