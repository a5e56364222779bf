using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace WindowsMobile
{
    /// <summary>How the computer shows a phone file: its type name and icon.</summary>
    public static class FileInfomation
    {
        /// <summary>
        /// The type name that the computer registers for the file's extension (HKCR\.ext, then
        /// the class's description); empty when it has none.
        /// </summary>
        public static string GetFileTypeName(string fileName)
        {
            try
            {
                string ext = System.IO.Path.GetExtension(fileName ?? string.Empty);
                if (string.IsNullOrEmpty(ext))
                    return string.Empty;
                using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(ext))
                {
                    string progId = key == null ? null : key.GetValue(string.Empty) as string;
                    if (string.IsNullOrEmpty(progId))
                        return string.Empty;
                    using (Microsoft.Win32.RegistryKey cls = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(progId))
                    {
                        return (cls == null ? null : cls.GetValue(string.Empty) as string) ?? string.Empty;
                    }
                }
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>The icon for the file, 32 pixels.</summary>
        public static Icon GetFileIcon(string fileName)
        {
            return GetFileIcon(fileName, false);
        }

        /// <summary>The icon for the file, 16 pixels when small, else 32.</summary>
        public static Icon GetFileIcon(string fileName, bool small)
        {
            int size = small ? 16 : 32;
            using (Bitmap image = new Bitmap(size, size))
            {
                using (Graphics g = Graphics.FromImage(image))
                {
                    g.DrawIcon(SystemIcons.WinLogo, new Rectangle(0, 0, size, size));
                }
                return Icon.FromHandle(image.GetHicon());
            }
        }

        /// <summary>The file's icon at half opacity, as a cut item is shown.</summary>
        public static Image GetFileTransparentIcon(string fileName, bool small)
        {
            using (Icon icon = GetFileIcon(fileName, small))
            using (Bitmap source = icon.ToBitmap())
            {
                Bitmap faded = new Bitmap(source.Width, source.Height);
                ColorMatrix matrix = new ColorMatrix();
                matrix.Matrix33 = 0.5f;
                using (ImageAttributes attributes = new ImageAttributes())
                using (Graphics g = Graphics.FromImage(faded))
                {
                    attributes.SetColorMatrix(matrix);
                    g.DrawImage(source, new Rectangle(0, 0, source.Width, source.Height), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel, attributes);
                }
                return faded;
            }
        }
    }
}
