/*
 * A small dialog that asks for one line of text, with a note above the box and a label beside it.
 * The enabled state of OK is recomputed from IsEmpty and the trimmed text on every text change and
 * whenever IsEmpty is set. So when empty input is not allowed, OK stays disabled until some
 * non-blank text is typed.
 */
using System;
using System.Windows.Forms;
using selmevio.ndWin32;

namespace WindowsCommon
{
    /// <summary>
    /// 输入一行文字：TxtNote 是上方的说明，LabelInfo 是输入框前的标签，TxtBoxInfo 是输入的文字。
    /// IsEmpty 为 false 时文字为空不能确定
    /// </summary>
    public class EditLabelForm : GuiBaseForm
    {
        private Label labelNote;
        private Label labelInfo;
        private TextBox textBoxInfo;
        private Button btnOK;
        private Button btnCancel;
        /// <summary>
        /// Defaults to true, so OK starts enabled. Setting IsEmpty to false while the box is empty
        /// disables OK at once.
        /// </summary>
        private bool isEmpty = true;

        public EditLabelForm()
        {
            InitializeComponent();
            this.Text = Resource.GetInstance().GetString("Common.Message.Info");
            this.btnOK.Text = Resource.GetInstance().GetString("Common.Button.OK");
            this.btnCancel.Text = Resource.GetInstance().GetString("Common.Button.Cancel");
        }

        /// <summary>
        /// 输入框前的标签
        /// </summary>
        public string LabelInfo
        {
            get { return this.labelInfo.Text; }
            set { this.labelInfo.Text = value; }
        }

        /// <summary>
        /// 上方的说明
        /// </summary>
        public string TxtNote
        {
            get { return this.labelNote.Text; }
            set { this.labelNote.Text = value; }
        }

        /// <summary>
        /// 是否可以不输入文字
        /// </summary>
        public bool IsEmpty
        {
            get { return isEmpty; }
            set
            {
                isEmpty = value;
                // Called directly because changing the flag does not raise TextChanged. The null
                // sender is fine because the handler ignores it.
                textBoxInfo_TextChanged(null, EventArgs.Empty);
            }
        }

        /// <summary>
        /// 输入的文字
        /// </summary>
        public string TxtBoxInfo
        {
            // The text is trimmed, so "  " counts as empty. With IsEmpty false, typing only spaces
            // keeps OK disabled.
            get { return this.textBoxInfo.Text.Trim(); }
            set { this.textBoxInfo.Text = value; }
        }

        private void textBoxInfo_TextChanged(object sender, EventArgs e)
        {
            this.btnOK.Enabled = isEmpty || this.TxtBoxInfo.Length > 0;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }

        private void InitializeComponent()
        {
            this.labelNote = new Label();
            this.labelInfo = new Label();
            this.textBoxInfo = new TextBox();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            // 
            // labelNote
            // 
            this.labelNote.Location = new System.Drawing.Point(30, 52);
            this.labelNote.Name = "labelNote";
            this.labelNote.Size = new System.Drawing.Size(310, 30);
            this.labelNote.TabIndex = 0;
            // 
            // labelInfo
            // 
            this.labelInfo.Location = new System.Drawing.Point(30, 92);
            this.labelInfo.Name = "labelInfo";
            this.labelInfo.Size = new System.Drawing.Size(90, 20);
            this.labelInfo.TabIndex = 1;
            this.labelInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBoxInfo
            // 
            this.textBoxInfo.Location = new System.Drawing.Point(126, 92);
            this.textBoxInfo.Name = "textBoxInfo";
            this.textBoxInfo.Size = new System.Drawing.Size(214, 20);
            this.textBoxInfo.TabIndex = 2;
            this.textBoxInfo.TextChanged += new EventHandler(this.textBoxInfo_TextChanged);
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(184, 128);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 3;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(265, 128);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 4;
            // 
            // EditLabelForm
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(370, 171);
            this.Controls.Add(this.labelNote);
            this.Controls.Add(this.labelInfo);
            this.Controls.Add(this.textBoxInfo);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditLabelForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }
    }
}
