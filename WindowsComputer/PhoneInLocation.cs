namespace WindowsComputer
{
    /// <summary>
    /// 电话号码的归属地：区号、城市、邮编；查不到时都是空字符串
    /// </summary>
    public class PhoneInLocation
    {
        /// <summary>
        /// 区号，如 010、0571
        /// </summary>
        public string Code = string.Empty;

        /// <summary>
        /// 归属地（省市）
        /// </summary>
        public string City = string.Empty;

        /// <summary>
        /// 邮编
        /// </summary>
        public string Post = string.Empty;
    }
}
