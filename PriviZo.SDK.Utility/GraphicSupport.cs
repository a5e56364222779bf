/*
 * Drawing helpers for owner-drawn controls: a greyed copy of an image, the position of an item
 * aligned inside a rectangle with margins, and aligned text on one line or wrapped. The position
 * and text helpers both read a ContentAlignment through Horizontal and Vertical. Those two reduce
 * it to Near, Center or Far on each axis using bit masks.
 */
using System.Drawing;
using System.Windows.Forms;

namespace PriviZo.SDK.Utility
{
    /// <summary>
    /// 控件绘图的辅助方法
    /// </summary>
    public static class GraphicSupport
    {
        /// <summary>
        /// 灰色的图片，for a disabled control; null gives null.
        /// </summary>
        public static Image GetDisabledImage(Image image)
        {
            if (image == null)
            {
                return null;
            }
            // The new bitmap starts fully transparent and matches the source size; the caller owns
            // it and should dispose it.
            Bitmap disabled = new Bitmap(image.Width, image.Height);
            using (Graphics g = Graphics.FromImage(disabled))
            {
                ControlPaint.DrawImageDisabled(g, image, 0, 0, Color.Transparent);
            }
            return disabled;
        }

        /// <summary>
        /// The top-left point of an item of itemSize aligned inside area, whose top-left is
        /// origin, keeping the margins left, right, top and bottom.
        /// </summary>
        public static Point GetPointAligned(Size itemSize, Point origin, Size area, int left, int right, int top, int bottom, ContentAlignment align)
        {
            // Near alignment keeps the item at the origin plus the left and top margins.
            int x = origin.X + left;
            int y = origin.Y + top;
            if (Horizontal(align) == StringAlignment.Center)
            {
                // Centring splits the space left between the margins. With item width 20, area
                // width 100, margins 10 and 10 and origin 0, x = 10 + (100 - 10 - 10 - 20) / 2 =
                // 40. Integer division puts an odd leftover pixel on the far side, and an item
                // wider than the space gets a negative offset.
                x += (area.Width - left - right - itemSize.Width) / 2;
            }
            else if (Horizontal(align) == StringAlignment.Far)
            {
                // Far alignment replaces the start instead of adding to it, so the same item gets
                // x = 100 - 10 - 20 = 70.
                x = origin.X + area.Width - right - itemSize.Width;
            }
            if (Vertical(align) == StringAlignment.Center)
            {
                y += (area.Height - top - bottom - itemSize.Height) / 2;
            }
            else if (Vertical(align) == StringAlignment.Far)
            {
                y = origin.Y + area.Height - bottom - itemSize.Height;
            }
            return new Point(x, y);
        }

        /// <summary>
        /// 在矩形中按对齐方式写一行文字，grey when disabled.
        /// </summary>
        public static void WriteText(Graphics g, string text, Font font, bool enabled, ContentAlignment align, Color color, int x, int y, int width, int height)
        {
            WriteText(g, text, font, enabled, false, align, color, x, y, width, height);
        }

        /// <summary>
        /// 写文字; wordWrap lets the text run onto more lines inside the rectangle.
        /// </summary>
        public static void WriteText(Graphics g, string text, Font font, bool enabled, bool wordWrap, ContentAlignment align, Color color, int x, int y, int width, int height)
        {
            if (string.IsNullOrEmpty(text))
            {
                return;
            }
            using (StringFormat format = new StringFormat())
            using (SolidBrush brush = new SolidBrush(enabled ? color : SystemColors.GrayText))
            {
                format.Alignment = Horizontal(align);
                format.LineAlignment = Vertical(align);
                if (!wordWrap)
                {
                    // Without wrapping, the text stays on one line and is cut with an ellipsis
                    // when it is wider than the rectangle.
                    format.FormatFlags = StringFormatFlags.NoWrap;
                    format.Trimming = StringTrimming.EllipsisCharacter;
                }
                g.DrawString(text, font, brush, new RectangleF(x, y, width, height), format);
            }
        }

        private static StringAlignment Horizontal(ContentAlignment align)
        {
            // ContentAlignment values are single bit flags, so OR-ing the three members of a
            // column lets one AND test match any row. MiddleRight gives Far here and Center in
            // Vertical.
            return Placement(align, ContentAlignment.TopCenter | ContentAlignment.MiddleCenter | ContentAlignment.BottomCenter, ContentAlignment.TopRight | ContentAlignment.MiddleRight | ContentAlignment.BottomRight);
        }

        private static StringAlignment Vertical(ContentAlignment align)
        {
            return Placement(align, ContentAlignment.MiddleLeft | ContentAlignment.MiddleCenter | ContentAlignment.MiddleRight, ContentAlignment.BottomLeft | ContentAlignment.BottomCenter | ContentAlignment.BottomRight);
        }

        private static StringAlignment Placement(ContentAlignment align, ContentAlignment center, ContentAlignment far)
        {
            // Center is tested first, so a value carrying both a center flag and a far flag counts
            // as Center. A value matching neither is Near.
            if ((align & center) != 0)
            {
                return StringAlignment.Center;
            }
            return (align & far) != 0 ? StringAlignment.Far : StringAlignment.Near;
        }
    }
}
