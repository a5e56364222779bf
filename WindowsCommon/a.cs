/*
 * Declares two int-backed enumerations, one naming an application and one naming install modes.
 */
using Microsoft.Win32;

namespace WindowsCommon
{
    public enum ApplicationList : int
    {
        /// <summary>
        /// Numbering starts at 1, so a default zero value matches no named member.
        /// </summary>
        PandaReader = 1
    }

    public enum InstallMode : int
    {
        None = 0,        // 不安装
        Auto = 1,        // 指定条码安装
        Manual = 2,      // 手动选择安装
        Unknown = 255    // 未知
    }
    
}
