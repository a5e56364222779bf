/*
 * Hosts a dial pad and a call-history list in the same spot of one form, switched through SetPanel
 * by two button-style radio buttons. The dial panel's ThisHandle is the state both sides share:
 * the panel sets it when it places a call. The form listens to the phone's telephony events
 * between load and close, clears the handle when that call reports a disconnect, and reloads the
 * history if it is on screen. Other code can preset the number through TelNumber or fill the call
 * line through ShowCall.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 拨号：拨号面板，以及显示来电和手机通话记录的通话记录面板
    /// </summary>
    public class DialForm : GuiBaseForm
    {
        /// <summary>
        /// 窗体显示的面板
        /// </summary>
        public enum DialPanel
        {
            DialupPanel,
            CallHistoryPanel
        }

        /// <summary>
        /// 拨号面板；它的 ThisHandle 是本窗体显示的通话
        /// </summary>
        public DialupPanel dialupPanel = new DialupPanel();
        private readonly Panel callHistoryPanel = new Panel();
        private readonly Label lblCall = new Label();
        private readonly CallLogView lvwCallHistory = new CallLogView();
        private readonly RadioButton rbtnDialup = new RadioButton();
        private readonly RadioButton rbtnCallHistory = new RadioButton();

        public DialForm()
            : this(DialPanel.DialupPanel)
        {
        }

        public DialForm(DialPanel panel)
        {
            Resource res = Resource.GetInstance();
            this.Name = "DialForm";
            this.Text = res.GetString("Main.Button.call");
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(554, 369);
            this.ndGuiPositionData = "185,70,39,73";
            this.Resizeable = true;

            // Tabs and resource keys are paired by index, so both arrays must keep the same order
            // and length. Each tab sits 110 pixels right of the previous one: x is 17 for the dial
            // tab and 127 for the history tab, leaving a 5-pixel gap after the 105-pixel width.
            RadioButton[] tabs = { rbtnDialup, rbtnCallHistory };
            string[] keys = { "Main.Button.call", "Main.Button.CallRecord" };
            for (int i = 0; i < tabs.Length; i++)
            {
                tabs[i].Appearance = Appearance.Button;
                tabs[i].TextAlign = ContentAlignment.MiddleCenter;
                tabs[i].Text = res.GetString(keys[i]);
                tabs[i].Location = new Point(17 + i * 110, 60);
                tabs[i].Size = new Size(105, 28);
                this.Controls.Add(tabs[i]);
            }
            rbtnDialup.Click += delegate { SetPanel(DialPanel.DialupPanel); };
            rbtnCallHistory.Click += delegate { SetPanel(DialPanel.CallHistoryPanel); };

            dialupPanel.Location = new Point(17, 96);
            dialupPanel.Size = new Size(520, 256);
            dialupPanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            // The history panel copies the dial panel's bounds and anchoring, so the two overlap
            // exactly and resize together while SetPanel keeps only one visible.
            callHistoryPanel.Location = dialupPanel.Location;
            callHistoryPanel.Size = dialupPanel.Size;
            callHistoryPanel.Anchor = dialupPanel.Anchor;
            lblCall.Name = "lblCall";
            lblCall.Dock = DockStyle.Top;
            lblCall.Height = 28;
            lblCall.TextAlign = ContentAlignment.MiddleLeft;
            lvwCallHistory.Name = "lvwCallHistory";
            lvwCallHistory.Dock = DockStyle.Fill;
            // The list is added before the label because docked controls are laid out from the
            // last-added one back. The label therefore claims its 28-pixel top strip first and the
            // list fills the rest instead of running under it.
            callHistoryPanel.Controls.Add(lvwCallHistory);
            callHistoryPanel.Controls.Add(lblCall);
            this.Controls.Add(dialupPanel);
            this.Controls.Add(callHistoryPanel);

            SetPanel(panel);
        }

        /// <summary>
        /// 显示后才接收手机的通话事件（关闭时停止）：只为取名字而创建、没有显示的窗口不接收
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            SocketMessage.Instance.TapiEvent += this.Instance_TapiEvent;
            this.FormClosed += delegate { SocketMessage.Instance.TapiEvent -= this.Instance_TapiEvent; };
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true);
        }

        /// <summary>
        /// 显示拨号面板或通话记录面板；通话记录面板每次显示时重新读取手机的通话记录
        /// </summary>
        public void SetPanel(DialPanel panel)
        {
            // Both tabs are set explicitly, so a call from code, not only a tab click, leaves the
            // tab state matching the panel shown.
            bool history = panel == DialPanel.CallHistoryPanel;
            rbtnDialup.Checked = !history;
            rbtnCallHistory.Checked = history;
            dialupPanel.Visible = !history;
            callHistoryPanel.Visible = history;
            if (history)
            {
                lvwCallHistory.LoadCalls();
            }
        }

        /// <summary>
        /// 要拨的号码，放进拨号面板并显示它
        /// </summary>
        public string TelNumber
        {
            get { return dialupPanel.TelNumber; }
            set
            {
                dialupPanel.TelNumber = value;
                SetPanel(DialPanel.DialupPanel);
            }
        }

        /// <summary>
        /// 显示来电：联系人的名称（item 可为 null）和号码
        /// </summary>
        public void ShowCall(ContactItem item, string number)
        {
            // FileAs goes before the number only when a contact is given and its FileAs is not
            // empty: FileAs "Home" with number "555" gives "Home 555", and a null item gives just
            // "555". The result fills argument 0 of the localized format string.
            string caller = item != null && item.FileAs.Length > 0 ? item.FileAs + " " + number : number;
            lblCall.Text = string.Format(Resource.GetInstance().GetString("Dial.Label.Incoming"), caller);
        }

        private delegate void TapiDelegate(object sender, TapiArgs args);

        /// <summary>
        /// 显示的通话结束后窗体不再占着它（ThisHandle 归 0，可以显示下一个来电），通话记录里多了这次通话
        /// </summary>
        private void Instance_TapiEvent(object sender, TapiArgs args)
        {
            if (this.InvokeRequired)
            {
                // BeginInvoke needs a window handle, so an event arriving before the handle exists
                // or after it is gone is dropped, not queued.
                if (this.IsHandleCreated)
                {
                    this.BeginInvoke(new TapiDelegate(this.Instance_TapiEvent), new object[] { sender, args });
                }
                return;
            }
            // Only a disconnect of the call this form is tracking counts. A zero ThisHandle means
            // none is tracked, so even an event whose device handle is 0 is ignored.
            if (args.Message != TapiMessage.LineCallState || (TapiCallState)args.dwParam1 != TapiCallState.Disconnected
                || dialupPanel.ThisHandle == 0 || args.hDevice != dialupPanel.ThisHandle)
            {
                return;
            }
            dialupPanel.ThisHandle = 0;
            if (callHistoryPanel.Visible)
            {
                lvwCallHistory.LoadCalls();
            }
        }
    }
}
