/*
 * Window that hosts a CallLogView filling the area inside its padding. The list is loaded when the
 * form loads and reloaded whenever a telephony event reports that a call has disconnected. The
 * TapiEvent handler is attached on Load and detached on FormClosed, so events are handled only
 * while the form is open.
 */
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 通话记录：列出手机的通话记录；显示时每次通话结束后重新读取
    /// </summary>
    public class CallLogForm : GuiBaseForm
    {
        private readonly CallLogView lvwCallLog = new CallLogView();

        public CallLogForm()
        {
            this.Name = "CallLogForm";
            this.Text = Resource.GetInstance().GetString("Main.Button.CallRecord");
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(534, 397);
            this.Padding = new Padding(17, 60, 17, 17);
            this.ndGuiPositionData = "185,70,39,73";
            this.Resizeable = true;
            lvwCallLog.Name = "lvwCallLog";
            lvwCallLog.Dock = DockStyle.Fill;
            this.Controls.Add(lvwCallLog);
            this.Load += delegate
            {
                lvwCallLog.LoadCalls();
                SocketMessage.Instance.TapiEvent += this.Instance_TapiEvent;
            };
            this.FormClosed += delegate { SocketMessage.Instance.TapiEvent -= this.Instance_TapiEvent; };
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true);
        }

        private void Instance_TapiEvent(object sender, TapiArgs args)
        {
            // Events may arrive on another thread, so they are re-posted to the UI thread with
            // BeginInvoke; if the window handle does not exist yet the event is dropped, because
            // BeginInvoke needs a handle.
            if (this.InvokeRequired)
            {
                if (this.IsHandleCreated)
                {
                    this.BeginInvoke(new SocketMessage.TapiDelegate(this.Instance_TapiEvent), new object[] { sender, args });
                }
                return;
            }
            // For LineCallState messages the new call state is read from dwParam1; only
            // Disconnected triggers a reload, while other states and other messages are ignored.
            if (args.Message == TapiMessage.LineCallState && (TapiCallState)args.dwParam1 == TapiCallState.Disconnected)
            {
                lvwCallLog.LoadCalls();
            }
        }
    }
}
