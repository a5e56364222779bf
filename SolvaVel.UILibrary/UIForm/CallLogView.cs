/*
 * Details-mode list of the call records read from the agent store named calllog, with one row per
 * record. LoadCalls rebuilds every row on each call and keeps each record's dictionary in its
 * item's Tag.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using selmevio.brireRo;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 手机的通话记录（手机端程序的记录库 calllog）：类型、姓名、号码、时间、通话时长，最近的在前
    /// </summary>
    public class CallLogView : ListView
    {
        private const string Store = "calllog";

        public CallLogView()
        {
            Resource res = Resource.GetInstance();
            this.View = View.Details;
            this.FullRowSelect = true;
            this.HideSelection = false;
            this.Columns.Add(res.GetString("Common.Columns.Type"), 90);
            this.Columns.Add(res.GetString("Common.Columns.Name"), 110);
            this.Columns.Add(res.GetString("SMS.ListColumn.Tel"), 110);
            this.Columns.Add(res.GetString("SMS.Columns.SMSTime"), 110);
            this.Columns.Add(res.GetString("CallLog.Columns.Duration"), 70);
        }

        /// <summary>
        /// 重新读取手机的通话记录；手机或手机代理不在时列表为空
        /// </summary>
        public void LoadCalls()
        {
            Resource res = Resource.GetInstance();
            List<Dictionary<string, string>> calls = ReadCalls();
            // 手机按发生的先后记录，最近的排在最前
            calls.Reverse();
            // BeginUpdate and EndUpdate hold off repainting while all rows are cleared and added
            // again.
            this.BeginUpdate();
            this.Items.Clear();
            foreach (Dictionary<string, string> call in calls)
            {
                string time = Get(call, "time");
                int seconds;
                // A missing or non-numeric seconds value leaves 0, shown as 00:00:00; 125 seconds
                // is shown as 00:02:05.
                int.TryParse(Get(call, "seconds"), out seconds);
                // The type value is lowercased and then looked up as a resource key, so a type of
                // Missed reads CallLog.Type.missed.
                ListViewItem item = new ListViewItem(res.GetString("CallLog.Type." + Get(call, "type").ToLower()));
                item.SubItems.Add(Get(call, "name"));
                item.SubItems.Add(Get(call, "number"));
                // An empty time leaves the column blank instead of being passed to TimerFormat.
                item.SubItems.Add(time.Length > 0 ? PublicModule.TimerFormat(res, time) : string.Empty);
                item.SubItems.Add(TimeSpan.FromSeconds(seconds).ToString());
                item.Tag = call;
                this.Items.Add(item);
            }
            this.EndUpdate();
        }

        private static List<Dictionary<string, string>> ReadCalls()
        {
            return AgentStore.List(Store, null, null);
        }

        private static string Get(Dictionary<string, string> call, string key)
        {
            return AgentStore.Get(call, key);
        }
    }
}
