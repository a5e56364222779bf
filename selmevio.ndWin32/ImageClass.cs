/*
 * Makes a resized copy of an image that fits inside a given box, drawn with high-quality bicubic
 * interpolation.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 图片处理
    /// </summary>
    public static class ImageClass
    {
        /// <summary>
        /// 缩小到 maxWidth × maxHeight 以内的新图片；keepRatio 为 true 时保持宽高比。
        /// 比范围小的图片保持原大小。
        /// </summary>
        public static Image GetThumbnail(Image image, int maxWidth, int maxHeight, bool keepRatio)
        {
            // Without keepRatio, each side is clamped on its own, so 800×600 into 200×200 becomes
            // 200×200. Either way, each side is at least 1 pixel.
            int width = Math.Max(1, Math.Min(image.Width, maxWidth));
            int height = Math.Max(1, Math.Min(image.Height, maxHeight));
            if (keepRatio)
            {
                // The scale is the smaller of the two ratios, capped at 1 so small images are not
                // enlarged: 800×600 into 200×200 gives 0.25, so 200×150.
                double scale = Math.Min(Math.Min((double)maxWidth / image.Width, (double)maxHeight / image.Height), 1.0);
                width = Math.Max(1, (int)Math.Round(image.Width * scale));
                height = Math.Max(1, (int)Math.Round(image.Height * scale));
            }
            // The returned bitmap is a new object owned by the caller; the source is only drawn
            // from.
            Bitmap thumbnail = new Bitmap(width, height);
            using (Graphics g = Graphics.FromImage(thumbnail))
            {
                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                g.DrawImage(image, new Rectangle(0, 0, width, height));
            }
            return thumbnail;
        }
    }
}
