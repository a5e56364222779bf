/*
 * Queues download tasks and runs every waiting one, in list order, on one background thread that
 * Add starts whenever no worker is alive. Add builds a DownloadTask, appends it to m_lst_tasks
 * (tasks are kept there, not in the inherited list) and calls CheckDownload. ThreadStart walks
 * m_lst_tasks, forwards each task's progress through DownloadingEvent, and raises
 * DownloadCompletionEvent on the worker thread after that task's Download call returns. Dispose
 * aborts a worker that is still running.
 */
using System;
using System.Collections.Generic;

namespace selmevio.iPhone.PcSuite
{
    public class DownloadManager : List<DownloadTask>, IDisposable
    {
        //有任务下载完成事件
        public event DownloadCompletionEvent DownloadCompletionEvent;
        //下载中事件
        public event DownloadingEvent DownloadingEvent;
        /// <summary>
        /// 任务管理
        /// </summary>
        private List<DownloadTask> m_lst_tasks;
        /// <summary>
        /// 下载线程
        /// </summary>
        private System.Threading.Thread m_thread_download;
        /// <summary>
        /// 构造
        /// </summary>
        public DownloadManager() : base()
        {
            //初始化
            m_lst_tasks = new List<DownloadTask>();
        }
        /// <summary>
        /// 添加下载
        /// </summary>
        /// <param name="source"></param>
        /// <param name="destination"></param>
        public void Add(string source, string destination, string id)
        {
            // Passes a null tag, so the completion args for such a task carry Tag null.
            Add(source, destination, id, null);
        }
        /// <summary>
        /// 添加下载
        /// </summary>
        /// <param name="source">源</param>
        /// <param name="destination">目标</param>
        /// <param name="id">唯一标识</param>
        /// <param name="tag">自定义数据</param>
        public void Add(string source, string destination, string id, Object tag)
        {
            //创建新任务
            DownloadTask task = new DownloadTask(source, destination, id);
            // The tag is copied into the completion event args, so handlers can match a finished
            // download to their own data.
            task.Tag = tag;
            //添加到列表
            m_lst_tasks.Add(task);
            //检测线程并开始工作
            CheckDownload();
        }
        /// <summary>
        /// 检测线程是否已开启，如果没有则开启。
        /// </summary>
        private void CheckDownload()
        {
            //检测线程
            if (m_thread_download == null || m_thread_download.ThreadState == System.Threading.ThreadState.Stopped)
            {
                // A thread is created only when none exists or the last one has stopped. While one
                // is running, a newly added task is still reached by its loop, because the loop
                // re-reads Count on each pass.
                m_thread_download = new System.Threading.Thread(new System.Threading.ThreadStart(this.ThreadStart));
                m_thread_download.Start();
            }
        }
        /// <summary>
        /// 线程开始
        /// </summary>
        private void ThreadStart()
        {
            // One args object is reused for every finished task, so a handler that keeps a
            // reference will see its fields overwritten by the next task.
            DownloadCompletionEventArgs e = new DownloadCompletionEventArgs();
            // Count is read on every iteration, so tasks appended during a run are handled by the
            // same thread. Tasks not in the Waitting state, such as ones already handled, are
            // skipped.
            for (int i = 0; i < m_lst_tasks.Count; i++)
            {
                DownloadTask item = m_lst_tasks[i];
                if (item.DownloadState == DownloadStates.Waitting)
                {
                    // Removing the handler before adding it keeps the forwarder attached only
                    // once, even if the same task is visited again.
                    item.m_downloadingEvent -= m_dlt_current_m_downloadingEvent;
                    item.m_downloadingEvent += m_dlt_current_m_downloadingEvent;
                    // 开始下载
                    item.Download();
                    // 发送任务下载完成的事件
                    if (DownloadCompletionEvent != null)
                    {
                        // These fields are read after Download returns, so DownloadState reports
                        // the state the task ended in.
                        e.ID = item.m_str_id;
                        e.Source = item.m_str_source;
                        e.Destination = item.m_str_destination;
                        e.DownloadState = item.DownloadState;
                        e.Tag = item.Tag;
                        if (DownloadCompletionEvent != null)
                        {
                            // The sender is a new object, not this manager or the task, so
                            // handlers must identify the task by ID or Tag.
                            DownloadCompletionEvent(new Object(), e);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// 下载进度事件转发
        /// </summary>
        private void m_dlt_current_m_downloadingEvent(object sender, DownloadingEventArgs e)
        {
            // Passes the task's own sender and args through unchanged.
            if (DownloadingEvent != null)
            {
                DownloadingEvent(sender, e);
            }
        }

        #region IDisposable
        public void Dispose()
        {
            // Only a thread that has not stopped is aborted. The 200 ms sleep gives it time to
            // unwind, and the method waits no longer than that.
            if (m_thread_download != null &&
                m_thread_download.ThreadState != System.Threading.ThreadState.Stopped)
            {
                //通知线程关闭
                m_thread_download.Abort();
                //等待0.2秒
                System.Threading.Thread.Sleep(200);
            }
        }
        #endregion
    }
}
