/*
 * Keeps a list of (start, length) ranges for link text inserted into a rich text box. The ranges
 * shift when a new link is inserted before them, and all of them are dropped when the text becomes
 * empty. InsertLink styles the inserted text blue and underlined, then restores the caret's
 * earlier style. A left click inside a recorded range raises LinkClicked with that range's text.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace WindowsCommon
{
    /// <summary>
    /// 可以插入链接文字的 RichTextBox：链接画成蓝色下划线，单击时以链接文字引发 LinkClicked
    /// </summary>
    public class RichTextBoxEx : RichTextBox
    {
        /// <summary>
        /// 链接的位置：起点和长度
        /// </summary>
        private readonly List<KeyValuePair<int, int>> links = new List<KeyValuePair<int, int>>();

        /// <summary>
        /// 在 position 处插入链接文字 text
        /// </summary>
        public void InsertLink(string text, int position)
        {
            if (position < 0 || position > TextLength)
            {
                throw new ArgumentOutOfRangeException("position");
            }
            if (string.IsNullOrEmpty(text))
            {
                return;
            }

            // 插入点之后的链接跟着后移
            for (int i = 0; i < links.Count; i++)
            {
                // A link that starts exactly at position is also shifted, because the new text
                // lands in front of it. For example, a link at 5 moves to 8 when "abc" is inserted
                // at 5.
                if (links[i].Key >= position)
                {
                    links[i] = new KeyValuePair<int, int>(links[i].Key + text.Length, links[i].Value);
                }
            }

            Select(position, 0);
            Color color = SelectionColor;
            // SelectionFont can be null when the selection spans several fonts, so the control's
            // Font is used instead.
            Font font = SelectionFont ?? Font;
            SelectionColor = Color.Blue;
            SelectionFont = new Font(font, font.Style | FontStyle.Underline);
            SelectedText = text;
            // The new range is recorded after the shifting loop, so it is not moved itself.
            links.Add(new KeyValuePair<int, int>(position, text.Length));

            // 之后输入的文字恢复原来的样式
            Select(position + text.Length, 0);
            SelectionColor = color;
            SelectionFont = font;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            // Ranges are cleared only when all text is gone.
            if (TextLength == 0)
            {
                links.Clear();
            }
            base.OnTextChanged(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left)
            {
                return;
            }

            int index = GetCharIndexFromPosition(e.Location);
            foreach (KeyValuePair<int, int> link in links)
            {
                // The last condition keeps Substring inside the current text when a recorded range
                // reaches past its end.
                if (index >= link.Key && index < link.Key + link.Value && link.Key + link.Value <= TextLength)
                {
                    OnLinkClicked(new LinkClickedEventArgs(Text.Substring(link.Key, link.Value)));
                    // Only the first matching range raises the event.
                    return;
                }
            }
        }
    }
}
