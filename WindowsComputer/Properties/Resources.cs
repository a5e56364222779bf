/*
 * Gives lazy access to the assembly's embedded resources through one ResourceManager. It is
 * created on first use from the resource base name and this class's assembly. CallerLoc returns a
 * binary resource as a byte array.
 */
namespace WindowsComputer.Properties
{
    /// <summary>
    /// 资源文件 Properties\Resources.resx
    /// </summary>
    internal class Resources
    {
        private static System.Resources.ResourceManager resourceMan;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new System.Resources.ResourceManager("WindowsComputer.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// 号码归属地数据库：zip 中的 SQLite 文件 CallerLoc
        /// </summary>
        internal static byte[] CallerLoc
        {
            // The cast expects a byte array; when GetObject finds no resource of that name and
            // returns null, the cast passes null through.
            get { return (byte[])ResourceManager.GetObject("CallerLoc"); }
        }
    }
}
