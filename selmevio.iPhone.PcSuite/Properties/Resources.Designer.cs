namespace selmevio.iPhone.PcSuite.Properties
{
    /// <summary>
    /// 程序的资源：标签按钮的三种图片，以及 cert、cusTSK 两个二进制文件
    /// </summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    resourceMan = new global::System.Resources.ResourceManager("selmevio.iPhone.PcSuite.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static byte[] cert
        {
            get { return (byte[])ResourceManager.GetObject("cert"); }
        }

        internal static byte[] cusTSK
        {
            get { return (byte[])ResourceManager.GetObject("cusTSK"); }
        }

        internal static global::System.Drawing.Bitmap TabButton
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("TabButton"); }
        }

        internal static global::System.Drawing.Bitmap TabButton_C
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("TabButton_C"); }
        }

        internal static global::System.Drawing.Bitmap TabButton_h
        {
            get { return (global::System.Drawing.Bitmap)ResourceManager.GetObject("TabButton_h"); }
        }
    }
}
