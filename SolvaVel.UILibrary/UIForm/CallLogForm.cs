using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 通话记录：列出手机的通话记录
    /// </summary>
    public class CallLogForm : Form
    {
        private readonly CallLogView lvwCallLog = new CallLogView();

        public CallLogForm()
        {
            this.Name = "CallLogForm";
            this.Text = Resource.GetInstance().GetString("Main.Button.CallRecord");
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(500, 320);
            lvwCallLog.Name = "lvwCallLog";
            lvwCallLog.Dock = DockStyle.Fill;
            this.Controls.Add(lvwCallLog);
            this.Load += delegate { lvwCallLog.LoadCalls(); };
        }
    }
}
