/*
 * Copies the phone's call log to a serialized DataTable file and back, for a sync manager that
 * runs each sync object through Export or Import. Both directions reach the phone only through the
 * AgentStore helpers on the calllog store. Both report one progress step per record through
 * Report, which lets a listener stop the run. Export reads every record first and writes the file
 * only after the loop. Import rebuilds all records from the file before passing them to the phone
 * in one Add call, so a stop during the loop leaves the phone unchanged.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using MobileSyncGuide;
using WindowsMobile;

namespace WebBackup
{
    /// <summary>
    /// 通话记录的备份与还原：手机的通话记录（号码、姓名、类型、时间、秒数）与文件夹中的 callhistory.dat
    /// </summary>
    public class CallHistorySync : SyncInterface
    {
        private const string Store = "calllog";
        /// <summary>
        /// Times are text in this exact format on the phone side and DateTime values in the file;
        /// Export parses with it and Import formats back with it, so a round trip keeps the same
        /// text.
        /// </summary>
        private const string DateFormat = "yyyy-MM-dd HH:mm:ss";

        private Device mobile = null;
        private string tmpFile = string.Empty;

        public event EventHandler<SyncProgressEventArgs> SyncProgress;
        public event EventHandler<SyncCompletedEventArgs> SyncCompleted;

        public CallHistorySync(Device mobile, string tmpFolder)
        {
            this.mobile = mobile;
            // Only the path is built here; Export creates the folder before writing, and Import
            // returns false while the file is missing.
            this.tmpFile = Path.Combine(tmpFolder, "callhistory.dat");
        }

        /// <summary>
        /// 读出手机的通话记录写入 callhistory.dat；Interrupt 立即返回，Cancel 不写文件
        /// </summary>
        public bool Export()
        {
            if (mobile == null || !mobile.IsConnected)
            {
                return false;
            }
            List<Dictionary<string, string>> records = List();
            using (DataTable dt = new DataTable("CallHistory"))
            {
                dt.Columns.Add("number", typeof(string));
                dt.Columns.Add("name", typeof(string));
                dt.Columns.Add("type", typeof(string));
                dt.Columns.Add("time", typeof(DateTime));
                dt.Columns.Add("seconds", typeof(int));

                SyncProgressEventArgs e = new SyncProgressEventArgs(0, records.Count, string.Empty);
                foreach (Dictionary<string, string> record in records)
                {
                    DataRow row = dt.NewRow();
                    row["number"] = Get(record, "number");
                    row["name"] = Get(record, "name");
                    row["type"] = Get(record, "type");
                    DateTime time;
                    // A time that is empty or not in DateFormat is skipped, so the column stays
                    // DBNull for that row; Import turns DBNull back into an empty string.
                    if (DateTime.TryParseExact(Get(record, "time"), DateFormat, null, System.Globalization.DateTimeStyles.None, out time))
                    {
                        row["time"] = time;
                    }
                    int seconds;
                    // A failed parse leaves seconds at 0, so a bad or missing value is stored as
                    // zero.
                    int.TryParse(Get(record, "seconds"), out seconds);
                    row["seconds"] = seconds;
                    dt.Rows.Add(row);
                    if (!Report(e))
                    {
                        return false;
                    }
                }
                // Cancel is read only after the loop, so all rows are built but no file is
                // written.
                if (e.Cancel)
                {
                    return false;
                }
                // The folder from the constructor may not exist yet, so it is created before the
                // write.
                Directory.CreateDirectory(Path.GetDirectoryName(tmpFile));
                return Common.Serialize<DataTable>(tmpFile, dt);
            }
        }

        /// <summary>
        /// 把 callhistory.dat 中的记录加入手机的通话记录
        /// </summary>
        public bool Import()
        {
            if (mobile == null || !mobile.IsConnected || !File.Exists(tmpFile))
            {
                return false;
            }
            DataTable dt = Common.Deserialize<DataTable>(tmpFile);
            if (dt == null)
            {
                return false;
            }
            using (dt)
            {
                List<Dictionary<string, string>> records = new List<Dictionary<string, string>>();
                SyncProgressEventArgs e = new SyncProgressEventArgs(0, dt.Rows.Count, string.Empty);
                foreach (DataRow row in dt.Rows)
                {
                    Dictionary<string, string> record = new Dictionary<string, string>();
                    record["number"] = Convert.ToString(row["number"]);
                    record["name"] = Convert.ToString(row["name"]);
                    record["type"] = Convert.ToString(row["type"]);
                    record["time"] = Convert.IsDBNull(row["time"]) ? string.Empty : ((DateTime)row["time"]).ToString(DateFormat);
                    record["seconds"] = Convert.ToString(row["seconds"]);
                    records.Add(record);
                    if (!Report(e))
                    {
                        return false;
                    }
                }
                if (e.Cancel)
                {
                    return false;
                }
                // Success needs the phone to add every record: for 20 rows, Add must report 20.
                return Add(records) == records.Count;
            }
        }

        /// <summary>
        /// 报告进度；Interrupt 时返回 false
        /// </summary>
        private bool Report(SyncProgressEventArgs e)
        {
            // Step is raised before the event, so with 10 records the listener sees 1/10 through
            // 10/10.
            e.Step++;
            e.Text = string.Format("{0}/{1}", e.Step, e.Total);
            if (SyncProgress != null)
            {
                SyncProgress(this, e);
            }
            if (e.Interrupt)
            {
                return false;
            }
            // Pumps window messages so the form stays responsive and its cancel button can be
            // clicked during the loop.
            Application.DoEvents();
            return true;
        }

        #region 手机的通话记录（手机端程序的记录库 calllog，014 的 AgentStore）

        private List<Dictionary<string, string>> List()
        {
            return AgentStore.List(Store, null, null);
        }

        /// <summary>
        /// 加入记录；返回手机加入的条数
        /// </summary>
        private int Add(List<Dictionary<string, string>> records)
        {
            return AgentStore.Add(Store, records).Count;
        }

        private static string Get(Dictionary<string, string> record, string key)
        {
            return AgentStore.Get(record, key);
        }

        #endregion
    }
}
