/*
 * A dialog that asks whether the next install should run automatically or let the user pick a
 * location on the phone. The radio buttons start from the stored Config.AutoInstall, and only OK
 * writes the choice back. Cancel therefore leaves the setting unchanged, though Mode still
 * reflects whichever radio button is checked.
 */
using System;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsComputer;

namespace WindowsCommon
{
    /// <summary>
    /// 安装前选择安装方式：自动安装（手机上不再询问），或在手机上选择安装位置。
    /// 确定时把选择存入 Config.AutoInstall
    /// </summary>
    public class InstallModeSelectForm : GuiBaseForm
    {
        private Label labelTitle;
        private RadioButton radioAuto;
        private RadioButton radioManual;
        private Button btnOK;
        private Button btnCancel;

        public InstallModeSelectForm()
        {
            InitializeComponent();
            this.Text = Resource.GetInstance().GetString("Applications.Label.Install");
            this.radioAuto.Text = Resource.GetInstance().GetString("Application.Radio.AutoInstall");
            this.radioManual.Text = Resource.GetInstance().GetString("Application.Radio.ManualInstall");
            this.btnOK.Text = Resource.GetInstance().GetString("Common.Button.OK");
            this.btnCancel.Text = Resource.GetInstance().GetString("Common.Button.Cancel");
            // Setting both buttons ensures one of them starts checked. Mode looks only at
            // radioAuto, so "manual" simply means "not auto".
            this.radioAuto.Checked = Config.AutoInstall;
            this.radioManual.Checked = !Config.AutoInstall;
        }

        /// <summary>
        /// 对话框上方的提示文字
        /// </summary>
        public void SetTitle(string title)
        {
            this.labelTitle.Text = title;
        }

        /// <summary>
        /// 选中的安装方式
        /// </summary>
        public InstallMode Mode
        {
            get { return this.radioAuto.Checked ? InstallMode.Auto : InstallMode.Manual; }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The setting is saved before DialogResult is set, because setting DialogResult closes
            // a modal dialog. Cancel and Esc close the dialog without this handler, so nothing is
            // saved.
            Config.AutoInstall = (Mode == InstallMode.Auto);
            this.DialogResult = DialogResult.OK;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }

        private void InitializeComponent()
        {
            this.labelTitle = new Label();
            this.radioAuto = new RadioButton();
            this.radioManual = new RadioButton();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            // 
            // labelTitle
            // 
            this.labelTitle.Location = new System.Drawing.Point(30, 52);
            this.labelTitle.Name = "labelTitle";
            this.labelTitle.Size = new System.Drawing.Size(330, 30);
            this.labelTitle.TabIndex = 0;
            // 
            // radioAuto
            // 
            this.radioAuto.Location = new System.Drawing.Point(42, 88);
            this.radioAuto.Name = "radioAuto";
            this.radioAuto.Size = new System.Drawing.Size(318, 20);
            this.radioAuto.TabIndex = 1;
            // 
            // radioManual
            // 
            this.radioManual.Location = new System.Drawing.Point(42, 114);
            this.radioManual.Name = "radioManual";
            this.radioManual.Size = new System.Drawing.Size(318, 20);
            this.radioManual.TabIndex = 2;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(204, 148);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 3;
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(285, 148);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 4;
            // 
            // InstallModeSelectForm
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(390, 191);
            this.Controls.Add(this.labelTitle);
            this.Controls.Add(this.radioAuto);
            this.Controls.Add(this.radioManual);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "InstallModeSelectForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }
    }
}
