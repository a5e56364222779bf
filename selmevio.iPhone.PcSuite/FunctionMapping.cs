/*
 * Maps feature names to short codes F1 to F36 in a static table filled once when the type is first
 * used. Some names share a code, such as finder and document, both F18, and backup and
 * backuptolocal, both F22.
 */
using System.Collections.Generic;

namespace selmevio.iPhone.PcSuite
{
    public static partial class RunStateReport
    {
        public sealed class FunctionMapping
        {
            #region
            /// <summary>
            /// Lookups by name are case-sensitive, and every key added here is lowercase, so a
            /// capitalized name finds nothing.
            /// </summary>
            public static readonly Dictionary<string, string> iPhonePCSuiteFunctionDic = new Dictionary<string, string>();
            /// <summary>
            /// Dictionary.Add throws on a repeated key, so adding a name that is already present
            /// makes the type fail to initialize and every later use of it throw.
            /// </summary>
            static FunctionMapping()
            {
                iPhonePCSuiteFunctionDic.Add("theme", "F1");
                iPhonePCSuiteFunctionDic.Add("ringtone", "F2");
                iPhonePCSuiteFunctionDic.Add("wall", "F3");
                iPhonePCSuiteFunctionDic.Add("backlight", "F4");
                iPhonePCSuiteFunctionDic.Add("rss", "F5");
                iPhonePCSuiteFunctionDic.Add("systeminfo", "F6");
                iPhonePCSuiteFunctionDic.Add("call", "F7");
                iPhonePCSuiteFunctionDic.Add("smschat", "F8");
                iPhonePCSuiteFunctionDic.Add("photo", "F9");
                iPhonePCSuiteFunctionDic.Add("calendar", "F10");
                iPhonePCSuiteFunctionDic.Add("contact", "F11");
                iPhonePCSuiteFunctionDic.Add("sms", "F12");
                iPhonePCSuiteFunctionDic.Add("createsms", "F13");
                iPhonePCSuiteFunctionDic.Add("task", "F14");
                iPhonePCSuiteFunctionDic.Add("poweroff", "F15");
                iPhonePCSuiteFunctionDic.Add("reboot", "F16");
                iPhonePCSuiteFunctionDic.Add("callhistory", "F17");
                // Shares F18 with document, so the code alone cannot tell these two names apart.
                iPhonePCSuiteFunctionDic.Add("finder", "F18");
                iPhonePCSuiteFunctionDic.Add("document", "F18");
                iPhonePCSuiteFunctionDic.Add("process", "F19");
                iPhonePCSuiteFunctionDic.Add("screen", "F20");
                iPhonePCSuiteFunctionDic.Add("application", "F21");
                iPhonePCSuiteFunctionDic.Add("backup", "F22");
                iPhonePCSuiteFunctionDic.Add("backuptolocal", "F22");
                // Shares F23 with restorefromlocal, just as backup and backuptolocal share F22.
                iPhonePCSuiteFunctionDic.Add("restore", "F23");
                iPhonePCSuiteFunctionDic.Add("restorefromlocal", "F23");
                iPhonePCSuiteFunctionDic.Add("bookmark", "F24");
                iPhonePCSuiteFunctionDic.Add("books", "F25");
                iPhonePCSuiteFunctionDic.Add("regedit", "F26");
                iPhonePCSuiteFunctionDic.Add("onekeytransfer", "F27");
                iPhonePCSuiteFunctionDic.Add("backuprestore", "F28");
                iPhonePCSuiteFunctionDic.Add("location", "F29");
                iPhonePCSuiteFunctionDic.Add("networkcommunity", "F30");
                iPhonePCSuiteFunctionDic.Add("bugreport", "F31");
                iPhonePCSuiteFunctionDic.Add("ndcorp", "F32");
                iPhonePCSuiteFunctionDic.Add("91phone", "F33");
                iPhonePCSuiteFunctionDic.Add("resourceshop", "F34");
                iPhonePCSuiteFunctionDic.Add("backuptonet", "F35");
                iPhonePCSuiteFunctionDic.Add("restorefromnet", "F36");
            }
            #endregion
        }
    }
}
