/*
 * Modal dialog that asks for an album name and a choice of one of two album types. The static
 * ShowDialog creates, shows and disposes it, then returns the trimmed name and the type list
 * index. OK closes the dialog only when the name is not blank, and Cancel closes it through its
 * DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// 新建网络相册：输入相册名称，选择相册类型（0 公开，1 私有）
    /// </summary>
    public class CreateWebAlbumForm : GuiBaseForm
    {
        private Label lblName;
        private TextBox txtName;
        private Label lblType;
        private ComboBox cbbType;
        private Button btnOK;
        private Button btnCancel;
        private Resource ndResource = Resource.GetInstance();

        public CreateWebAlbumForm()
        {
            lblName = new Label();
            txtName = new TextBox();
            lblType = new Label();
            cbbType = new ComboBox();
            btnOK = new Button();
            btnCancel = new Button();

            lblName.Location = new Point(30, 52);
            lblName.Size = new Size(70, 20);
            lblName.TextAlign = ContentAlignment.MiddleRight;
            txtName.Name = "txtName";
            txtName.Location = new Point(106, 52);
            txtName.Size = new Size(190, 21);
            txtName.MaxLength = 50;

            lblType.Location = new Point(30, 84);
            lblType.Size = new Size(70, 20);
            lblType.TextAlign = ContentAlignment.MiddleRight;
            cbbType.Name = "cbbType";
            cbbType.Location = new Point(106, 84);
            cbbType.Size = new Size(190, 20);
            // DropDownList blocks typed text, so the user can only pick one of the two entries
            // added below.
            cbbType.DropDownStyle = ComboBoxStyle.DropDownList;

            btnOK.Name = "btnOK";
            btnOK.Location = new Point(140, 122);
            btnOK.Size = new Size(75, 23);
            btnOK.Click += new EventHandler(btnOK_Click);
            btnCancel.Name = "btnCancel";
            btnCancel.Location = new Point(221, 122);
            btnCancel.Size = new Size(75, 23);
            btnCancel.DialogResult = DialogResult.Cancel;

            this.Text = ndResource.GetString("Photos.Form.CreateWebAlbum");
            lblName.Text = ndResource.GetString("Photos.Label.Name");
            lblType.Text = ndResource.GetString("Attribute.Label.Type");
            btnOK.Text = ndResource.GetString("Common.Button.OK");
            btnCancel.Text = ndResource.GetString("Common.Button.Cancel");
            // The order of these entries matters: the returned type is the index, 0 for the first
            // entry and 1 for the second.
            cbbType.Items.Add(ndResource.GetString("Photos.AlbumType.0"));
            cbbType.Items.Add(ndResource.GetString("Photos.AlbumType.1"));
            cbbType.SelectedIndex = 0;

            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ClientSize = new Size(330, 165);
            this.ndGuiPositionData = "180,60,20,55";
            // Enter goes through btnOK_Click, so the blank-name check also applies to it; Esc acts
            // as Cancel.
            this.AcceptButton = btnOK;
            this.CancelButton = btnCancel;
            this.Controls.AddRange(new Control[] { lblName, txtName, lblType, cbbType, btnOK, btnCancel });
        }

        /// <summary>
        /// 显示对话框；确定时 name 是去掉首尾空格的相册名称，type 是相册类型
        /// </summary>
        public static DialogResult ShowDialog(IWin32Window owner, out string name, out int type)
        {
            using (CreateWebAlbumForm form = new CreateWebAlbumForm())
            {
                DialogResult result = form.ShowDialog(owner);
                // Read after the dialog closes but before disposal. The values are filled even on
                // Cancel, so callers must check the returned result.
                name = form.txtName.Text.Trim();
                type = form.cbbType.SelectedIndex;
                return result;
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // 相册名称不能为空
            if (txtName.Text.Trim().Length == 0)
            {
                // DialogResult is left unchanged, so the dialog stays open with the focus back on
                // the name box.
                txtName.Focus();
                return;
            }
            // Setting DialogResult on a modal form closes it and becomes ShowDialog's return
            // value.
            this.DialogResult = DialogResult.OK;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }
    }
}
