/*
 * Shapes a WinForms control to the opaque pixels of an image. CreateControlRegion renders the
 * image at the control's size into a 32-bit ARGB bitmap. For an ndGuiForm it uses
 * ndGuiForm.DrawSplitImage with margins from ParseSplit, and for other controls a plain stretch.
 * OpaquePath then turns every horizontal run of non-transparent pixels into a one-pixel-high
 * rectangle, and the union of these becomes the Region. A null path leaves the control
 * rectangular.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 按背景图片的透明像素裁剪控件的形状
    /// </summary>
    public static class BitmapRegion
    {
        /// <summary>
        /// 把图片画到控件大小（窗体按其 ndGuiPositionData 九宫格），不透明的像素组成控件的 Region。
        /// 图片为 null 或整张透明时控件保持矩形。
        /// </summary>
        public static void CreateControlRegion(Control control, Image image)
        {
            if (control == null)
            {
                return;
            }
            if (image == null || control.Width <= 0 || control.Height <= 0)
            {
                control.Region = null;
                return;
            }
            using (Bitmap bitmap = new Bitmap(control.Width, control.Height, PixelFormat.Format32bppArgb))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                {
                    ndGuiForm form = control as ndGuiForm;
                    if (form != null)
                    {
                        ndGuiForm.DrawSplitImage(g, image, new Rectangle(Point.Empty, bitmap.Size), ParseSplit(form.ndSplit));
                    }
                    else
                    {
                        g.DrawImage(image, new Rectangle(Point.Empty, bitmap.Size));
                    }
                }
                GraphicsPath path = OpaquePath(bitmap);
                control.Region = path == null ? null : new Region(path);
            }
        }

        private static int[] ParseSplit(string value)
        {
            // Reads up to four comma-separated integers; missing or unparsable parts stay 0
            // because TryParse writes 0 on failure, so "4,4,4" gives [4,4,4,0] and "a,5" gives
            // [0,5,0,0]. Extra parts are ignored.
            int[] split = new int[4];
            string[] parts = value.Split(',');
            for (int i = 0; i < 4 && i < parts.Length; i++)
            {
                int.TryParse(parts[i], out split[i]);
            }
            return split;
        }

        /// <summary>
        /// 逐行把连续的不透明像素合成矩形；没有不透明像素时返回 null
        /// </summary>
        private static GraphicsPath OpaquePath(Bitmap bitmap)
        {
            BitmapData data = bitmap.LockBits(new Rectangle(Point.Empty, bitmap.Size), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            int[] pixels = new int[bitmap.Width * bitmap.Height];
            try
            {
                for (int y = 0; y < bitmap.Height; y++)
                {
                    // Rows are copied one at a time because Stride, the byte distance between
                    // rows, may differ from Width*4; each row lands at y*Width in the packed
                    // array.
                    Marshal.Copy(new IntPtr(data.Scan0.ToInt64() + (long)y * data.Stride), pixels, y * bitmap.Width, bitmap.Width);
                }
            }
            finally
            {
                // Unlocked in finally so an exception while copying does not leave the bitmap
                // locked.
                bitmap.UnlockBits(data);
            }
            GraphicsPath path = new GraphicsPath();
            bool any = false;
            for (int y = 0; y < bitmap.Height; y++)
            {
                int x = 0;
                while (x < bitmap.Width)
                {
                    // In 32bpp ARGB each int holds alpha in its top byte; the shift keeps the sign
                    // but is only compared with 0, so any nonzero alpha, even 1, counts as opaque.
                    while (x < bitmap.Width && (pixels[y * bitmap.Width + x] >> 24) == 0)
                    {
                        x++;
                    }
                    int start = x;
                    while (x < bitmap.Width && (pixels[y * bitmap.Width + x] >> 24) != 0)
                    {
                        x++;
                    }
                    if (x > start)
                    {
                        // A row reading transparent, transparent, opaque, opaque, transparent adds
                        // one rectangle at x=2 with width 2.
                        path.AddRectangle(new Rectangle(start, y, x - start, 1));
                        any = true;
                    }
                }
            }
            if (!any)
            {
                path.Dispose();
                return null;
            }
            return path;
        }
    }
}
