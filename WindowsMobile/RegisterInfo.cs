/*
 * Carries a result as a number and a text, both freely readable and writable, with nothing checked
 * on assignment.
 */
namespace WindowsMobile
{
    public class RegisterInfo
    {
        /// <summary>
        /// Stays -1 until a caller sets ResultID.
        /// </summary>
        int resultid = -1;
        string resultStr = string.Empty;

        public int ResultID
        {
            get
            {
                return resultid;
            }
            set
            {
                resultid=value;
            }
        }
        public string ResultStr
        {
            get
            {
                return resultStr;
            }
            set
            {
                resultStr=value;
            }
        }

    }
}
