namespace WindowsCommon
{
    /// <summary>
    /// 手机安装程序界面消息的标志位
    /// </summary>
    public static class InstallClass
    {
        /// <summary>
        /// value 中是否含有标志 flag（1 显示，2 选中）
        /// </summary>
        public static bool Compare(int value, int flag)
        {
            return (value & flag) == flag;
        }
    }
}
