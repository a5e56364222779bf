/*
 * Holds the signed-in user's session as process-wide static state: credential, user id, nickname,
 * two amount strings, a login flag and an IMEI. Every accessor reads or writes its backing field
 * directly with no checks, so whichever code sets a value last decides what the rest of the
 * program sees.
 */
namespace ResourceDll
{
    public class Account
    {
        /// <summary>
        /// 登陆全局字段
        /// </summary>
        private static string credential = string.Empty;
        private static string uid = string.Empty;
        private static string nickName = string.Empty;
        private static string totolScore = string.Empty;
        private static string available = string.Empty;
        /// <summary>
        /// Starts false, and nothing here ties it to the other fields, so setting it neither fills
        /// nor clears them.
        /// </summary>
        private static bool isLogin = false;
        private static string currentImei = string.Empty;
        /// <summary>
        /// 登陆票据
        /// </summary>
        public static string Credential
        {
            get { return credential; }
            set { credential = value; }
        }
        /// <summary>
        /// 当前登陆用户ID
        /// </summary>
        public static string Uid
        {
            get { return uid; }
            set { uid = value; }
        }
        /// <summary>
        /// 当前登陆用户昵称
        /// </summary>
        public static string NickName
        {
            get { return nickName; }
            set { nickName = value; }
        }
        /// <summary>
        /// 总金额
        /// </summary>
        public static string TotolScore
        {
            get { return totolScore; }
            set { totolScore = value; }
        }
        /// <summary>
        /// 可用金额
        /// </summary>
        public static string Available
        {
            get { return available; }
            set { available = value; }
        }
        /// <summary>
        /// 当前用户是否登陆
        /// </summary>
        public static bool IsLogin
        {
            get { return isLogin; }
            set { isLogin = value; }
        }
        /// <summary>
        /// Same plain static pass-through as the others; it holds an empty string until assigned.
        /// </summary>
        public static string CurrentImei
        {
            get { return currentImei; }
            set { currentImei = value; }
        }
    }
}
