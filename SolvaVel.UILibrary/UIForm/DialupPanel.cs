/*
 * Builds a number box, a 3-by-4 grid of keys that append to it, and a dial button. Dialing sends
 * the number to the phone and keeps the returned call handle in ThisHandle, which the hosting form
 * matches against later call events.
 */
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 拨号面板：号码框和拨号键盘；ThisHandle 是它所在窗体显示的通话的 TAPI 句柄（0 表示没有）
    /// </summary>
    public class DialupPanel : Panel
    {
        private const string KeyChars = "123456789*0#";
        private readonly TextBox txtNumber = new TextBox();
        private readonly Button btnDial = new Button();

        public DialupPanel()
        {
            txtNumber.Name = "txtNumber";
            txtNumber.Location = new Point(20, 15);
            txtNumber.Width = 180;
            this.Controls.Add(txtNumber);
            // Key i goes to column i % 3 and row i / 3, spaced 62 and 36 pixels: '0' at index 10
            // lands at (82, 158). Because key is declared inside the loop, each click handler
            // appends its own button's text.
            for (int i = 0; i < KeyChars.Length; i++)
            {
                Button key = new Button();
                key.Text = KeyChars[i].ToString();
                key.Location = new Point(20 + (i % 3) * 62, 50 + (i / 3) * 36);
                key.Size = new Size(56, 30);
                key.Click += delegate { txtNumber.AppendText(key.Text); };
                this.Controls.Add(key);
            }
            btnDial.Text = Resource.GetInstance().GetString("SMS.Label.Tell");
            btnDial.Location = new Point(20, 200);
            btnDial.Size = new Size(180, 30);
            btnDial.Name = "btnDial";
            btnDial.Click += delegate { Dial(); };
            this.Controls.Add(btnDial);
        }

        /// <summary>
        /// 让手机拨打号码框里的号码；手机的回答是这次通话的 TAPI 句柄
        /// </summary>
        private void Dial()
        {
            ByteWriter w = new ByteWriter();
            w.Write(TelNumber);
            byte[] answer = Device.Instance.Command.Invoke(Function.DIAL, w.Buffer);
            // No answer, or one shorter than four bytes, leaves ThisHandle as it was.
            if (answer != null && answer.Length >= 4)
            {
                ThisHandle = new ByteReader(ref answer).ReadInt32();
            }
        }

        /// <summary>
        /// 显示的通话的 TAPI 句柄；0 表示没有
        /// </summary>
        public int ThisHandle { get; set; }

        /// <summary>
        /// 要拨的号码
        /// </summary>
        public string TelNumber
        {
            get { return txtNumber.Text; }
            // A null value is stored as an empty string.
            set { txtNumber.Text = value ?? string.Empty; }
        }
    }
}
