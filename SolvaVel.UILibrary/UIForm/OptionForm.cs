/*
 * Shows five check boxes bound to Config settings. Each box is set from Config when the form is
 * built. Save writes all five back only when OK is clicked or Enter triggers it; Cancel, Esc or
 * closing the window leaves Config unchanged.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsComputer;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 选项：程序设置（Config）的开关，确定时保存
    /// </summary>
    public class OptionForm : GuiBaseForm
    {
        private readonly CheckBox chkDisplayCall = new CheckBox();
        private readonly CheckBox chkDisplayNewSMS = new CheckBox();
        private readonly CheckBox chkActiveRun = new CheckBox();
        private readonly CheckBox chkDisplayInstallMode = new CheckBox();
        private readonly CheckBox chkAutoInstall = new CheckBox();

        public OptionForm()
        {
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("OptionForm.Text");
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ClientSize = new Size(340, 250);
            this.ndGuiPositionData = "180,60,20,55";
            // Boxes and resource keys are paired by index, so both arrays must keep the same order
            // and length. The boxes stack 28 pixels apart from y 47, so the fifth sits at y 159.
            CheckBox[] boxes = { chkDisplayCall, chkDisplayNewSMS, chkActiveRun, chkDisplayInstallMode, chkAutoInstall };
            string[] keys = { "OptionForm.DisplayCall", "OptionForm.DisplayNewSMS", "OptionForm.ActiveRun", "OptionForm.DisplayInstallMode", "OptionForm.AutoInstall" };
            for (int i = 0; i < boxes.Length; i++)
            {
                boxes[i].Text = res.GetString(keys[i]);
                boxes[i].Location = new Point(30, 47 + i * 28);
                boxes[i].AutoSize = true;
                this.Controls.Add(boxes[i]);
            }
            chkDisplayCall.Checked = Config.DisplayCall;
            chkDisplayNewSMS.Checked = Config.DisplayNewSMS;
            chkActiveRun.Checked = Config.ActiveRun;
            chkDisplayInstallMode.Checked = Config.DisplayInstallMode;
            chkAutoInstall.Checked = Config.AutoInstall;

            Button ok = new Button { Text = res.GetString("Common.Button.OK"), DialogResult = DialogResult.OK, Location = new Point(150, 202) };
            Button cancel = new Button { Text = res.GetString("Common.Button.Cancel"), DialogResult = DialogResult.Cancel, Location = new Point(240, 202) };
            // Besides their DialogResult values, which end a modal form, both buttons call Close,
            // so the form also closes when it is not shown modally.
            ok.Click += delegate { Save(); Close(); };
            cancel.Click += delegate { Close(); };
            this.Controls.Add(ok);
            this.Controls.Add(cancel);
            // Enter anywhere on the form clicks OK and so saves; Esc clicks Cancel.
            this.AcceptButton = ok;
            this.CancelButton = cancel;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }

        private void Save()
        {
            // Writes all five settings, changed or not, in the same order as the boxes.
            Config.DisplayCall = chkDisplayCall.Checked;
            Config.DisplayNewSMS = chkDisplayNewSMS.Checked;
            Config.ActiveRun = chkActiveRun.Checked;
            Config.DisplayInstallMode = chkDisplayInstallMode.Checked;
            Config.AutoInstall = chkAutoInstall.Checked;
        }
    }
}
