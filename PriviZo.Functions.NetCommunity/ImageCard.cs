/*
 * Builds a fixed-layout card for one photo in an upload list: a checkbox, a zoomed thumbnail and
 * three caption and text-box rows, all created and placed in the constructor. The properties only
 * forward to those child controls. Callers set the captions and the image, then read back the
 * checkbox state and the typed text when uploading.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// 上传列表中的一张照片：勾选框、缩略图，以及可编辑的名称、地点和标签
    /// </summary>
    public class ImageCard : UserControl
    {
        private CheckBox chkSelect;
        private PictureBox picImage;
        private Label lblName;
        private Label lblLocation;
        private Label lblInfo;
        private TextBox txtName;
        private TextBox txtLocation;
        private TextBox txtInfo;

        public ImageCard()
        {
            chkSelect = new CheckBox();
            picImage = new PictureBox();
            lblName = new Label();
            lblLocation = new Label();
            lblInfo = new Label();
            txtName = new TextBox();
            txtLocation = new TextBox();
            txtInfo = new TextBox();

            // The checkbox sits at y 40, so its 16px height is centred on the 96px card height (40
            // + 8 = 48).
            chkSelect.Location = new Point(6, 40);
            chkSelect.Size = new Size(16, 16);

            // Zoom keeps the photo's aspect ratio inside the 120×84 box, which leaves 6px above
            // and below in the 96px card.
            picImage.Location = new Point(26, 6);
            picImage.Size = new Size(120, 84);
            picImage.SizeMode = PictureBoxSizeMode.Zoom;
            picImage.BorderStyle = BorderStyle.FixedSingle;

            Label[] labels = { lblName, lblLocation, lblInfo };
            TextBox[] boxes = { txtName, txtLocation, txtInfo };
            for (int i = 0; i < labels.Length; i++)
            {
                // Rows are 28px apart: labels at y 10, 38, 66 and boxes at 8, 36, 64. The boxes
                // sit two pixels higher so the 21px box and the 20px label line up.
                labels[i].Location = new Point(154, 10 + i * 28);
                labels[i].Size = new Size(60, 20);
                labels[i].TextAlign = ContentAlignment.MiddleRight;
                boxes[i].Location = new Point(218, 8 + i * 28);
                boxes[i].Size = new Size(300, 21);
                // Right anchoring stretches each box with the card. At the starting width a box
                // ends at 218 + 300 = 518, and widening keeps that 12px right margin.
                boxes[i].Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            }

            this.BackColor = Color.White;
            this.Size = new Size(530, 96);
            this.Controls.Add(chkSelect);
            this.Controls.Add(picImage);
            this.Controls.AddRange(labels);
            this.Controls.AddRange(boxes);
        }

        /// <summary>
        /// 是否选中上传
        /// </summary>
        public bool Checked { get => chkSelect.Checked; set => chkSelect.Checked = value; }

        /// <summary>
        /// 照片
        /// </summary>
        public Image Image { get => picImage.Image; set => picImage.Image = value; }

        public string LabelName { get => lblName.Text; set => lblName.Text = value; }
        public string LabelLocation { get => lblLocation.Text; set => lblLocation.Text = value; }
        public string LabelInfo { get => lblInfo.Text; set => lblInfo.Text = value; }

        /// <summary>
        /// 照片名称、拍摄地点和标签
        /// </summary>
        public string TextName { get => txtName.Text; set => txtName.Text = value; }
        public string TextLocation { get => txtLocation.Text; set => txtLocation.Text = value; }
        public string TextInfo { get => txtInfo.Text; set => txtInfo.Text = value; }
    }
}
