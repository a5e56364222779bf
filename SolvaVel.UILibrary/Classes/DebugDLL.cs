namespace SolvaVel.UILibrary.Classes
{
    /// <summary>
    /// 是否是调试版本：调试版本不接管未处理的异常。
    /// </summary>
    public static class DebugDLL
    {
        public static bool IsDebug
        {
            get
            {
#if DEBUG
                return true;
#else
                return false;
#endif
            }
        }
    }
}
