/*
 * Provides process-wide static access points: UI text through the Resource singleton, skin images
 * through the ResourceDll singleton, a shared table of open new-message forms and one Phone
 * object. The classes nested in MyPCSuite only derive from the top-level ones, so their static
 * members can also be reached through MyPCSuite.
 */
using System;
using System.Collections;
using System.Drawing;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 当前语言的界面文字，与 Resource.GetInstance() 读同一个语言包
    /// </summary>
    public class MyResource
    {
        /// <summary>
        /// Created once for the process and never replaced; callers add and remove entries
        /// themselves.
        /// </summary>
        private static readonly Hashtable m_MessageformHashtable = new Hashtable();

        /// <summary>
        /// Protected so the class is not created directly, while the nested MyPCSuite class can
        /// still derive from it.
        /// </summary>
        protected MyResource()
        {
        }

        public static string GetString(string key)
        {
            return Resource.GetInstance().GetString(key);
        }

        /// <summary>
        /// 正在显示的新短信提示窗体，键是提示窗体占用的位置序号
        /// </summary>
        public static Hashtable MessageformHashtable
        {
            get { return m_MessageformHashtable; }
        }
    }

    /// <summary>
    /// 皮肤图片，取自 ResourceDll
    /// </summary>
    public class MyResourceDLL
    {
        protected MyResourceDLL()
        {
        }

        public static Image GetImage(string name)
        {
            return global::ResourceDll.ResourceDll.GetInstance().GetImage(name);
        }
    }

    /// <summary>
    /// 程序的公共对象：MyResource（界面文字）、MyResourceDLL（皮肤图片）和 MyPhone（当前手机）
    /// </summary>
    public static class MyPCSuite
    {
        private static readonly Phone m_Phone = new Phone();

        /// <summary>
        /// 同 selmevio.ndWin32.MyResource
        /// </summary>
        public class MyResource : global::selmevio.ndWin32.MyResource
        {
        }

        /// <summary>
        /// 同 selmevio.ndWin32.MyResourceDLL
        /// </summary>
        public class MyResourceDLL : global::selmevio.ndWin32.MyResourceDLL
        {
        }

        /// <summary>
        /// 当前连接的手机
        /// </summary>
        public static Phone MyPhone
        {
            get { return m_Phone; }
        }

        /// <summary>
        /// 手机信息：Version 是手机系统版本，连接手机时由设备层设置
        /// </summary>
        public class Phone
        {
            private string m_Version = string.Empty;

            public string Version
            {
                get { return m_Version; }
                // Null is stored as empty, so Version never returns null.
                set { m_Version = value ?? string.Empty; }
            }
        }
    }
}
