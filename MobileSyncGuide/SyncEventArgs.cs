/*
 * Carries progress and stop requests from a sync step to its handlers and back, and reports at the
 * end whether the run was stopped.
 */
using System;

namespace MobileSyncGuide
{
    /// <summary>
    /// 同步进度：Step/Total 和显示的文字。处理者设 Interrupt 立即停止；设 Cancel 不再写入结果（或停止）
    /// </summary>
    public class SyncProgressEventArgs : EventArgs
    {
        public SyncProgressEventArgs(int step, int total, string text)
        {
            Step = step;
            Total = total;
            Text = text;
        }

        /// <summary>
        /// NoteSync and SyncManager increment Step before raising the event, so handlers see 1
        /// through Total.
        /// </summary>
        public int Step { get; set; }

        public int Total { get; set; }

        public string Text { get; set; }

        /// <summary>
        /// 立即停止
        /// </summary>
        public bool Interrupt { get; set; }

        /// <summary>
        /// 取消：不再写入结果
        /// </summary>
        public bool Cancel { get; set; }
    }

    /// <summary>
    /// 同步结束；IsCancel 表示被取消
    /// </summary>
    public class SyncCompletedEventArgs : EventArgs
    {
        public SyncCompletedEventArgs(bool isCancel)
        {
            IsCancel = isCancel;
        }

        /// <summary>
        /// The private setter fixes the outcome when the event is created.
        /// </summary>
        public bool IsCancel { get; private set; }
    }
}
