/*
 * Gives one shared access point to the assembly's embedded resources. GetInstance creates the
 * single instance lazily under a mutex. Each getter passes a resource name to
 * Resource.ResourceManager and casts the result to the expected type. Because resourceCulture
 * stays null, lookups use the current UI culture.
 */
using System;
using System.Drawing;
using System.Resources;
using System.Text;
using System.Threading;
using System.IO;

namespace ResourceDll
{
    /// <summary>
    /// 本地资源管理器
    /// </summary>
    public class ResourceDll
    {
        #region 字段
        private static ResourceDll m_resourcedll;

        private static global::System.Globalization.CultureInfo resourceCulture = null;
        /// <summary>
        /// Guards the lazy creation in GetInstance so two threads calling it at once cannot both
        /// build an instance.
        /// </summary>
        static Mutex mMutex = new Mutex();

        #endregion

        #region 构造方法
        /// <summary>
        /// 用于战士本地资源工具的入口
        /// </summary>
        /// <returns>Resource对象</returns>
        public static ResourceDll GetInstance()
        {
            mMutex.WaitOne();
            // Any exception from construction is swallowed, and finally always releases the mutex,
            // so a failure returns the field as it stands instead of propagating.
            try
            {
                if (m_resourcedll == null)
                {
                    m_resourcedll = new ResourceDll();
                }
            }
            catch
            {
                
            }
            finally
            {
                mMutex.ReleaseMutex();
            }
            return m_resourcedll;
        }
        #endregion

        #region 公共方法
        /// <summary>
        /// 获取Image本地资源
        /// </summary>
        /// <param name="strResourceName">资源名称</param>
        /// <returns>Image值</returns>
        public Image GetImage(string strResourceName)
        {
            // GetObject returns null for a missing name, and the cast passes that null through; a
            // resource of another type makes the cast throw InvalidCastException.
            return (Image)Resource.ResourceManager.GetObject(strResourceName,resourceCulture);
        }
        /// <summary>
        /// 获取Object本地资源
        /// </summary>
        /// <param name="strResourceName">资源名称</param>
        /// <returns>Object值</returns>
        public Object GetObject(string strResourceName)
        {
            return Resource.ResourceManager.GetObject(strResourceName,resourceCulture);
        }

        /// <summary>
        /// 获取字符串本地资源
        /// </summary>
        /// <param name="strResourceName">资源名称</param>
        /// <returns>字符串值</returns>
        public string GetString(string strResourceName)
        {
            return (string)Resource.ResourceManager.GetString(strResourceName,resourceCulture);
        }

        /// <summary>
        /// 获取Icon本地资源
        /// </summary>
        /// <param name="strResourceName">资源名称</param>
        /// <returns>Icon值</returns>
        public Icon GetIcon(string strResourceName)
        {
            return (Icon)Resource.ResourceManager.GetObject(strResourceName,resourceCulture);
        }

        /// <summary>
        /// 获取文件流本地资源
        /// </summary>
        /// <param name="strResourceName">文件名</param>
        /// <returns>文件流</returns>
        public UnmanagedMemoryStream GetStream(string strResourceName)
        {
            // Returns the named resource as an unmanaged memory stream read from the embedded
            // data.
            return Resource.ResourceManager.GetStream(strResourceName,resourceCulture);
        }
        #endregion
    }
}
