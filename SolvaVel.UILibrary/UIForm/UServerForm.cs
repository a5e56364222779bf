/*
 * Shows a one- or two-line connection status built entirely in the constructor from its two flags.
 * The phone line is added only when ActiveSync works and the form was opened from the menu. That
 * line reports OK only when a device is connected and Agent.IsCorrect holds.
 */
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 连接检查：电脑上的 ActiveSync 是否可用，以及（从菜单打开时）手机是否已连接、手机上的助手是否正常
    /// </summary>
    public class UServerForm : GuiBaseForm
    {
        public UServerForm(bool activeSyncCorrect, bool fromMenu)
        {
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("UServerForm.Text");
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(380, 170);
            this.ndGuiPositionData = "180,60,20,55";
            string text = res.GetString(activeSyncCorrect ? "UServerForm.ActiveSyncOK" : "UServerForm.NoActiveSync");
            if (activeSyncCorrect && fromMenu)
            {
                // The && stops before evaluating Agent.IsCorrect when no device is connected.
                bool agent = Device.Instance.IsConnected && Agent.IsCorrect;
                // The two messages are joined with a line break, and the 60-pixel-high label
                // leaves room for both lines.
                text += "\r\n" + res.GetString(agent ? "UServerForm.AgentOK" : "UServerForm.NoAgent");
            }
            Label status = new Label { Text = text, Location = new Point(30, 52), Size = new Size(320, 60) };
            // The close button carries DialogResult.OK, so a ShowDialog caller gets OK. As
            // AcceptButton it also closes the form on Enter.
            Button close = new Button { Text = res.GetString("Common.Button.Close"), DialogResult = DialogResult.OK, Location = new Point(275, 127) };
            close.Click += delegate { Close(); };
            this.Controls.Add(status);
            this.Controls.Add(close);
            this.AcceptButton = close;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }
    }
}
