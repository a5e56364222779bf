/*
 * Export and Import both go through Run, which attaches a relay handler to one item at a time, so
 * SyncSubProgress only carries events from the item that is running. Only the main-progress
 * handler decides the result, because the items' own true or false returns are not examined.
 */
using System;
using System.Collections.Generic;

namespace MobileSyncGuide
{
    /// <summary>
    /// 依次对 SyncList 中的每一项执行 Export 或 Import。每项的进度转为 SyncSubProgress；
    /// 每项结束后发 SyncMainProgress（第几项/共几项），处理者设 Cancel 或 Interrupt 即停止；
    /// 最后发 SyncMainCompleted。TmpFolder 是各项数据所在的文件夹。
    /// </summary>
    public class SyncManager
    {
        private readonly List<SyncInterface> syncList = new List<SyncInterface>();
        private readonly string tmpFolder;

        public event EventHandler<SyncProgressEventArgs> SyncSubProgress;
        public event EventHandler<SyncProgressEventArgs> SyncMainProgress;
        public event EventHandler<SyncCompletedEventArgs> SyncMainCompleted;

        public SyncManager(string folder)
        {
            this.tmpFolder = folder;
        }

        public List<SyncInterface> SyncList
        {
            get { return syncList; }
        }

        public string TmpFolder
        {
            get { return tmpFolder; }
        }

        /// <summary>
        /// 备份：从手机导出每一项；没有被取消时返回 true
        /// </summary>
        public bool Export()
        {
            return Run(true);
        }

        /// <summary>
        /// 还原：把每一项导入手机；没有被取消时返回 true
        /// </summary>
        public bool Import()
        {
            return Run(false);
        }

        private bool Run(bool export)
        {
            SyncProgressEventArgs main = new SyncProgressEventArgs(0, syncList.Count, string.Empty);
            bool cancel = false;
            // ToArray iterates a copy, so handlers that change SyncList during the run do not
            // break the loop; the change applies to the next run.
            foreach (SyncInterface item in syncList.ToArray())
            {
                // The handler is attached only around the call and removed in finally, so it does
                // not stay on an item if Export or Import throws.
                item.SyncProgress += OnItemProgress;
                try
                {
                    if (export)
                    {
                        item.Export();
                    }
                    else
                    {
                        item.Import();
                    }
                }
                finally
                {
                    item.SyncProgress -= OnItemProgress;
                }
                // Step is incremented before the event, so after the first of three items,
                // handlers see "1/3".
                main.Step++;
                main.Text = string.Format("{0}/{1}", main.Step, main.Total);
                if (SyncMainProgress != null)
                {
                    SyncMainProgress(this, main);
                }
                // Either flag stops the run after the current item, and items already finished
                // keep their effect.
                if (main.Cancel || main.Interrupt)
                {
                    cancel = true;
                    break;
                }
            }
            // Raised for both finished and stopped runs, but not when an item throws. With an
            // empty list it is raised with false, and Run returns true.
            if (SyncMainCompleted != null)
            {
                SyncMainCompleted(this, new SyncCompletedEventArgs(cancel));
            }
            return !cancel;
        }

        private void OnItemProgress(object sender, SyncProgressEventArgs e)
        {
            if (SyncSubProgress != null)
            {
                // The item is forwarded as sender along with the same args object, so a
                // sub-handler that sets Interrupt or Cancel reaches the item itself.
                SyncSubProgress(sender, e);
            }
        }
    }
}
