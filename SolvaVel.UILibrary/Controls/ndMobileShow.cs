/*
 * Previews one image below a row of three radio buttons, re-laying the picture box whenever the
 * image, the phone screen size or the chosen option changes. ShowImage is the one place that
 * decides visibility, size and sizing mode, so every setter and every option switch ends in it.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvaVel.UILibrary.Controls
{
    /// <summary>
    /// 图片预览：三个选项按适合大小、手机效果（按手机屏幕 MobileSize 缩放）或实际大小显示 ImageShow；
    /// 没有图片时显示 NoShowImage 的文字。
    /// </summary>
    public class ndMobileShow : UserControl
    {
        private readonly RadioButton rbtnFitSize = new RadioButton();
        private readonly RadioButton rbtnMobile = new RadioButton();
        private readonly RadioButton rbtnRealSize = new RadioButton();
        private readonly PictureBox picture = new PictureBox();
        private readonly Label lblNoImage = new Label();
        private Image m_Image;
        private Size m_MobileSize = new Size(240, 320);

        public ndMobileShow()
        {
            RadioButton[] buttons = { rbtnFitSize, rbtnMobile, rbtnRealSize };
            for (int i = 0; i < buttons.Length; i++)
            {
                // The buttons sit 92 pixels apart on the top strip, at x = 4, 96 and 188.
                buttons[i].Location = new Point(4 + i * 92, 4);
                buttons[i].AutoSize = true;
                // Checking one option unchecks another, so a switch calls ShowImage twice; it only
                // sets properties, so running it again changes nothing.
                buttons[i].CheckedChanged += delegate { ShowImage(); };
                this.Controls.Add(buttons[i]);
            }
            // The top 30 pixels are left for the options, and ShowImage takes the same 30 off the
            // height.
            picture.Location = new Point(0, 30);
            picture.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lblNoImage.Dock = DockStyle.Fill;
            lblNoImage.TextAlign = ContentAlignment.MiddleCenter;
            this.Controls.Add(picture);
            this.Controls.Add(lblNoImage);
            // Selecting the phone view here also runs ShowImage once, which shows the no-image
            // text before any image is set.
            rbtnMobile.Checked = true;
        }

        public Image ImageShow
        {
            get { return m_Image; }
            set { m_Image = value; ShowImage(); }
        }

        public Size MobileSize
        {
            get { return m_MobileSize; }
            set { m_MobileSize = value; ShowImage(); }
        }

        public bool RbtnMobileVisible
        {
            get { return rbtnMobile.Visible; }
            set
            {
                rbtnMobile.Visible = value;
                // A hidden option must not stay in effect, so the selection moves to fit size.
                if (!value && rbtnMobile.Checked)
                {
                    rbtnFitSize.Checked = true;
                }
            }
        }

        public string RbtnFitSizeText { get { return rbtnFitSize.Text; } set { rbtnFitSize.Text = value; } }
        public string RbtnMobileText { get { return rbtnMobile.Text; } set { rbtnMobile.Text = value; } }
        public string RbtnRealSizeText { get { return rbtnRealSize.Text; } set { rbtnRealSize.Text = value; } }
        public string NoShowImage { get { return lblNoImage.Text; } set { lblNoImage.Text = value; } }

        private void ShowImage()
        {
            lblNoImage.Visible = m_Image == null;
            picture.Visible = m_Image != null;
            picture.Image = m_Image;
            // The full area is set first, so leaving the phone view restores the size that view
            // shrank.
            picture.Size = new Size(this.Width, this.Height - 30);
            if (rbtnRealSize.Checked)
            {
                picture.SizeMode = PictureBoxSizeMode.CenterImage;
            }
            else if (rbtnMobile.Checked)
            {
                picture.SizeMode = PictureBoxSizeMode.StretchImage;
                // Stretches to the phone screen, capped by the space available: in a 300 by 400
                // control the picture is 240 by 320, and in a 200 by 300 control it is 200 by 270.
                picture.Size = new Size(System.Math.Min(this.Width, m_MobileSize.Width), System.Math.Min(this.Height - 30, m_MobileSize.Height));
            }
            else
            {
                picture.SizeMode = PictureBoxSizeMode.Zoom;
            }
        }
    }
}
