/*
 * Shows a one-button message box whose icon depends on the caller's enum value: any value whose
 * name contains "_No" gets a warning icon, all others an information icon.
 */
using System;
using System.Windows.Forms;

namespace SolvaVel.UILibrary.Classes
{
    /// <summary>
    /// 提示框。style 是调用方的消息种类（如 MainForm.MessageStyle），错误类的提示用警告图标。
    /// </summary>
    public class MessageClass
    {
        private readonly object m_Phone;

        public MessageClass(object myPhone)
        {
            m_Phone = myPhone;
        }

        public DialogResult ShowMessage(string text, string title, Enum style)
        {
            bool error = style.ToString().Contains("_No");
            return MessageBox.Show(text, title, MessageBoxButtons.OK, error ? MessageBoxIcon.Warning : MessageBoxIcon.Information);
        }
    }
}
