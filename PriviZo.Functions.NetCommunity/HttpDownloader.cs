/*
 * Queue of HTTP downloads keyed by URL. StartDownload adds a waiting task, and StartWaiting
 * launches background threads in list order up to MaxTaskCount. Each thread streams the response
 * to the save path and reports progress and completion through callbacks posted to the owner
 * control. List and state changes happen under one lock, and finished tasks stay listed with their
 * final state until removed. Removing a task sets a flag the worker checks between reads, so it
 * stops, deletes its partial file and runs no later callback; each finished download and each
 * Remove call starts more waiting tasks.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Threading;
using System.Windows.Forms;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// 下载任务的状态
    /// </summary>
    public enum DownloadStates
    {
        /// <summary>
        /// Returned by GetState for a URL that is not in the list.
        /// </summary>
        Unknow = -1,
        Waitting = 0,
        Downloading = 1,
        Failed = 2,
        Successful = 3,
        Cancelled = 4
    }

    /// <summary>
    /// 下载过程回调：总长度（未知时为 -1）、已完成字节、速度（字节/秒）、剩余时间（秒）
    /// </summary>
    public delegate void DownloadingCallback(DownloadStates state, string src, string path, long total, long completed, long speed, long leftTime);

    /// <summary>
    /// 下载结束回调：结果状态和所用时间（毫秒）
    /// </summary>
    public delegate void DownloadCompletedCallback(DownloadStates state, string src, string path, long totalUseTime);

    /// <summary>
    /// 多任务 HTTP 下载队列：任务以下载地址为键，最多 MaxTaskCount 个同时下载，其余排队等待。
    /// 回调在 StartDownload 传入的控件的线程上执行。结束的任务留在列表中，直到调用 Remove。
    /// </summary>
    public class HttpDownloader
    {
        private class DownloadTask
        {
            public string Src;
            public string SavePath;
            public Control Owner;
            public DownloadingCallback Downloading;
            public DownloadCompletedCallback Completed;
            public DownloadStates State = DownloadStates.Waitting;
            /// <summary>
            /// volatile because it is set under the lock by caller threads but read without the
            /// lock by the worker thread and by posted callbacks.
            /// </summary>
            public volatile bool Removed;
        }

        private readonly List<DownloadTask> tasks = new List<DownloadTask>();
        private readonly object sync = new object();
        private int maxTaskCount = 5;

        /// <summary>
        /// 最多同时下载的任务数（至少 1）
        /// </summary>
        public int MaxTaskCount
        {
            get { return maxTaskCount; }
            set
            {
                // Values below 1 become 1. Raising the limit starts waiting tasks at once;
                // lowering it does not stop running ones.
                maxTaskCount = Math.Max(1, value);
                StartWaiting();
            }
        }

        /// <summary>
        /// 列表中的任务数（包括正在下载的）
        /// </summary>
        public int TaskCount
        {
            get
            {
                lock (sync)
                {
                    return tasks.Count;
                }
            }
        }

        /// <summary>
        /// 正在下载的任务数
        /// </summary>
        public int TaskRunningCount
        {
            get
            {
                lock (sync)
                {
                    // Counts only Downloading tasks; waiting and finished tasks are counted by
                    // TaskCount.
                    return tasks.FindAll(t => t.State == DownloadStates.Downloading).Count;
                }
            }
        }

        public bool Contains(string src)
        {
            lock (sync)
            {
                return Find(src) != null;
            }
        }

        /// <summary>
        /// 任务的状态；不在列表中时为 Unknow
        /// </summary>
        public DownloadStates GetState(string src)
        {
            lock (sync)
            {
                DownloadTask task = Find(src);
                return task == null ? DownloadStates.Unknow : task.State;
            }
        }

        /// <summary>
        /// 从列表中去掉任务；正在下载的停止下载并删除未完成的文件，不再回调
        /// </summary>
        public void Remove(string src)
        {
            lock (sync)
            {
                DownloadTask task = Find(src);
                if (task != null)
                {
                    Drop(task);
                }
            }
            StartWaiting();
        }

        /// <summary>
        /// keep 为 true 时只保留处于 state 的任务，其余都去掉；为 false 时去掉处于 state 的任务
        /// </summary>
        public void Remove(DownloadStates state, bool keep)
        {
            lock (sync)
            {
                foreach (DownloadTask task in tasks.ToArray())
                {
                    // With keep true and state Successful, every task not Successful is dropped;
                    // with keep false, only the Successful ones are dropped.
                    if ((task.State == state) != keep)
                    {
                        Drop(task);
                    }
                }
            }
            StartWaiting();
        }

        /// <summary>
        /// 去掉全部任务
        /// </summary>
        public void RemoveAll()
        {
            lock (sync)
            {
                foreach (DownloadTask task in tasks.ToArray())
                {
                    Drop(task);
                }
            }
        }

        /// <summary>
        /// 加入下载任务（地址已在列表中时不加），有空位时立即开始下载
        /// </summary>
        public void StartDownload(Control owner, string src, string savePath, DownloadingCallback downloading, DownloadCompletedCallback completed)
        {
            if (owner != null && !owner.IsHandleCreated)
            {
                // 回调要送到 owner 的线程，所以先建好它的窗口句柄
                IntPtr handle = owner.Handle;
            }
            lock (sync)
            {
                // A URL already listed is ignored, including its new callbacks and save path, even
                // when that task has finished.
                if (Find(src) != null)
                {
                    return;
                }
                tasks.Add(new DownloadTask { Src = src, SavePath = savePath, Owner = owner, Downloading = downloading, Completed = completed });
            }
            StartWaiting();
        }

        /// <summary>
        /// The caller must hold sync.
        /// </summary>
        private DownloadTask Find(string src)
        {
            return tasks.Find(t => t.Src == src);
        }

        private void Drop(DownloadTask task)
        {
            task.Removed = true;
            if (task.State == DownloadStates.Downloading)
            {
                // A running task is marked Cancelled here, and the worker leaves this state alone
                // because it writes state only for tasks that are not Removed.
                task.State = DownloadStates.Cancelled;
            }
            // Dropping only takes the task out of the list; its worker stops at the next check of
            // Removed.
            tasks.Remove(task);
        }

        /// <summary>
        /// 按加入的顺序开始等待中的任务，直到同时下载的任务数达到 MaxTaskCount
        /// </summary>
        private void StartWaiting()
        {
            lock (sync)
            {
                // Counted once and then incremented as tasks start. State is set to Downloading
                // before the thread starts, so a concurrent call cannot start the same task twice.
                int running = tasks.FindAll(t => t.State == DownloadStates.Downloading).Count;
                foreach (DownloadTask task in tasks)
                {
                    if (running >= maxTaskCount)
                    {
                        break;
                    }
                    if (task.State == DownloadStates.Waitting)
                    {
                        task.State = DownloadStates.Downloading;
                        running++;
                        // Copied into a local so each thread's lambda captures its own task.
                        DownloadTask started = task;
                        new Thread(() => Download(started)) { IsBackground = true }.Start();
                    }
                }
            }
        }

        private void Download(DownloadTask task)
        {
            Stopwatch watch = Stopwatch.StartNew();
            // Stays Failed unless the download finishes or is cancelled.
            DownloadStates result = DownloadStates.Failed;
            try
            {
                // The first callback reports total -1 and zero progress before the request is
                // sent.
                Post(task, delegate
                {
                    if (task.Downloading != null)
                    {
                        task.Downloading(DownloadStates.Downloading, task.Src, task.SavePath, -1, 0, 0, 0);
                    }
                });
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(task.Src);
                using (WebResponse response = request.GetResponse())
                using (Stream input = response.GetResponseStream())
                {
                    // ContentLength is -1 when the server sends no length; it is passed on as is.
                    long total = response.ContentLength;
                    long completed = 0;
                    long reported = 0;
                    // FileMode.Create truncates any existing file at the save path.
                    using (FileStream output = new FileStream(task.SavePath, FileMode.Create))
                    {
                        byte[] buffer = new byte[8192];
                        int read;
                        // Removed is checked before every read, so a removal stops the download
                        // within one buffer.
                        while (!task.Removed && (read = input.Read(buffer, 0, buffer.Length)) > 0)
                        {
                            output.Write(buffer, 0, read);
                            completed += read;
                            // 每 0.2 秒报告一次进度
                            if (watch.ElapsedMilliseconds - reported >= 200)
                            {
                                reported = watch.ElapsedMilliseconds;
                                ReportProgress(task, watch, total, completed);
                            }
                        }
                    }
                    if (task.Removed)
                    {
                        // The delete runs after the output stream's using block has closed the
                        // file.
                        File.Delete(task.SavePath);
                        result = DownloadStates.Cancelled;
                    }
                    else
                    {
                        // A final report after the loop shows the last bytes even when they
                        // arrived within 200 ms of the previous report.
                        ReportProgress(task, watch, total, completed);
                        result = DownloadStates.Successful;
                    }
                }
            }
            catch (Exception)
            {
                // Any failure in the request, read, write or delete ends here; a task that was
                // removed meanwhile counts as Cancelled.
                result = task.Removed ? DownloadStates.Cancelled : DownloadStates.Failed;
            }

            lock (sync)
            {
                // A removed task is already out of the list, so its state is not updated.
                if (!task.Removed)
                {
                    task.State = result;
                }
            }
            long useTime = watch.ElapsedMilliseconds;
            // Completion is posted like progress, so it is skipped for a task removed before it
            // runs.
            Post(task, delegate
            {
                if (task.Completed != null)
                {
                    task.Completed(result, task.Src, task.SavePath, useTime);
                }
            });
            // The finished task frees a slot for the next waiting one.
            StartWaiting();
        }

        private void ReportProgress(DownloadTask task, Stopwatch watch, long total, long completed)
        {
            // Elapsed time has a 1 ms floor to avoid dividing by zero. With 1,000,000 bytes in 2
            // s, speed is 500,000 B/s; with a total of 3,000,000, leftTime = 2,000,000 / 500,000 =
            // 4 s, and an unknown total gives 0.
            double seconds = Math.Max(watch.Elapsed.TotalSeconds, 0.001);
            long speed = (long)(completed / seconds);
            long leftTime = total > 0 && speed > 0 ? (total - completed) / speed : 0;
            Post(task, delegate
            {
                if (task.Downloading != null)
                {
                    task.Downloading(DownloadStates.Downloading, task.Src, task.SavePath, total, completed, speed, leftTime);
                }
            });
        }

        /// <summary>
        /// 在 owner 的线程上执行回调；执行时任务已去掉或 owner 已关闭则不执行
        /// </summary>
        private void Post(DownloadTask task, MethodInvoker callback)
        {
            MethodInvoker run = delegate
            {
                // Removed is checked again when the callback runs, since the task may be removed
                // between posting and running.
                if (!task.Removed)
                {
                    callback();
                }
            };
            try
            {
                // BeginInvoke queues the callback on the owner's thread without making the worker
                // wait. With no owner, the callback runs on the worker thread. If BeginInvoke
                // throws InvalidOperationException, for example because the owner's handle is
                // gone, the callback is dropped.
                if (task.Owner != null)
                {
                    task.Owner.BeginInvoke(run);
                }
                else
                {
                    run();
                }
            }
            catch (InvalidOperationException)
            {
            }
        }
    }
}
