/*
 * Moves task items between a connected device and a DataTable file named note.dat inside the given
 * folder. Export reads every task from TaskCollection, writes one row per task and serializes the
 * table, while Import deserializes that file and saves a newly constructed task for each row. Both
 * run on the calling thread, raise SyncProgress after each item with a localized step and total
 * text, and yield to the UI with Application.DoEvents between items. A handler can set Interrupt
 * to stop at once, and Cancel is checked after the loop; both end in false, as does an absent or
 * disconnected device.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Data;
using System.Windows.Forms;
using WindowsMobile;
using MobileSyncGuide;

namespace WebBackup
{
    public class NoteSync:SyncInterface 
    {
        private Device mobile = null;
        private string tmpFolder = string.Empty;

        public event EventHandler<SyncProgressEventArgs> SyncProgress;
        public event EventHandler<SyncCompletedEventArgs> SyncCompleted;

        public NoteSync(Device mobile, string tmpFolder)
        {
            this.mobile = mobile;
            // The field holds the full file path, not the folder, and Export writes and Import
            // reads this same file, so both instances must be built with the same folder argument.
            this.tmpFolder = Path.Combine(tmpFolder,"note.dat");
        }

        public bool Export()
        {
            if (mobile != null && mobile.IsConnected)
            {
                // A null list aborts with false; an empty list still produces and saves a table
                // with no rows.
                List<Task> taskList = TaskCollection.GetInstantiated().GetAllTask();
                if (taskList == null) return false;

                // These column names and types are the file format Import reads back, so renaming
                // or retyping one breaks the lookups there and existing backup files.
                using (DataTable dtNoteInfo = new DataTable())
                {
                    dtNoteInfo.Columns.Add("rowid", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("title", Type.GetType("System.String"));
                    dtNoteInfo.Columns.Add("summary", Type.GetType("System.String"));
                    dtNoteInfo.Columns.Add("content", Type.GetType("System.String"));
                    dtNoteInfo.Columns.Add("creationdate", Type.GetType("System.DateTime"));
                    dtNoteInfo.Columns.Add("duedate", Type.GetType("System.DateTime"));
                    dtNoteInfo.Columns.Add("isrecurring", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("recurrencetype", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("reminderset", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("reminder", Type.GetType("System.DateTime"));
                    dtNoteInfo.Columns.Add("status", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("sensitivity", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("importance", Type.GetType("System.Int32"));

                    // Step counts tasks handled, so with 10 tasks the events report Step 1 through
                    // 10 against Total 10.
                    SyncProgressEventArgs SyncStatus = new SyncProgressEventArgs(0, taskList.Count, string.Empty);

                    // export all notes
                    foreach (Task tsk in taskList)
                    {
                        DataRow row = dtNoteInfo.NewRow();
                        row["title"] = tsk.Subject;
                        row["content"] = tsk.Body;
                        // Missing dates are stored as DBNull, which Import reads back as an empty
                        // string and replaces with the current time or the start date.
                        row["creationdate"] = tsk.StartDate.HasValue ? (object)tsk.StartDate.Value : DBNull.Value;
                        row["duedate"] = tsk.DueDate.HasValue ? (object)tsk.DueDate.Value : DBNull.Value;
                        row["isrecurring"] = Convert.ToInt32(tsk.IsRecurring);
                        row["recurrencetype"] = Convert.ToInt32(tsk.RecurrencePattern.RecurrenceType);
                        row["reminderset"] = Convert.ToInt32(tsk.ReminderSet);
                        // The reminder column stays DBNull unless ReminderSet is true, matching
                        // Import, which reads reminder only when reminderset is nonzero.
                        if (tsk.ReminderSet == true)
                        {
                            row["reminder"] = tsk.ReminderTime.Value;
                        }
                        row["status"] = Convert.ToInt32(tsk.Complete);
                        row["sensitivity"] = Convert.ToInt32(tsk.Sensitivity);
                        row["importance"] = Convert.ToInt32(tsk.Importance);

                        dtNoteInfo.Rows.Add(row);

                        SyncStatus.Step += 1;
                        SyncStatus.Text = string.Format(selmevio.ndWin32.Resource.GetInstance().GetString("MobileSyncGuide.Text.ExportNote"), SyncStatus.Step, SyncStatus.Total);
                        if (this.SyncProgress != null)
                        {
                            this.SyncProgress.Invoke(this, SyncStatus);
                        }

                        // Interrupt is read right after the handlers run, so a handler can stop
                        // the export before any file is written and the partial table is
                        // discarded.
                        if (SyncStatus.Interrupt)
                            return false;

                        Application.DoEvents();
                    }

                    // The file is written only if no handler set Cancel, and true is returned only
                    // when Serialize reports success.
                    if (!SyncStatus.Cancel)
                    {
                        bool bRet = Common.Serialize<DataTable>(this.tmpFolder, dtNoteInfo);
                        if (bRet)
                            return true;
                    }
                }


            }

            return false;
        }

        public bool Import()
        {
            if (mobile != null && mobile.IsConnected)
            {
                // Without a file from an earlier Export there is nothing to restore, so the method
                // fails instead of importing nothing.
                if (!File.Exists(this.tmpFolder))
                    return false;

                DataTable dt = Common.Deserialize<DataTable>(this.tmpFolder);
                // The using block disposes the deserialized table whether the loop finishes or
                // returns early.
                using (DataTable dtNoteInfo = dt)
                {
                    SyncProgressEventArgs SyncStatus = new SyncProgressEventArgs(0, dt.Rows.Count, string.Empty);

                    foreach (DataRow row in dt.Rows)
                    {
                        Task task = new Task();
                        task.Subject = row["title"].ToString();
                        task.Body = row["content"].ToString();

                        // DBNull.ToString() gives an empty string, so a null creation date becomes
                        // DateTime.Now and a null due date falls back to the start date set just
                        // above.
                        if (!string.IsNullOrEmpty(row["creationdate"].ToString()))
                        {
                            task.StartDate = Convert.ToDateTime(row["creationdate"].ToString());
                        }
                        else
                        {
                            task.StartDate = DateTime.Now;
                        }

                        if (!string.IsNullOrEmpty(row["duedate"].ToString()))
                        {
                            task.DueDate = Convert.ToDateTime(row["duedate"].ToString());
                        }
                        else
                        {
                            task.DueDate = task.StartDate;
                        }

                        // Each optional int column is copied only when present, leaving the new
                        // task's own value otherwise; any nonzero value converts to true.
                        if (!Convert.IsDBNull(row["isrecurring"]))
                        {
                            task.IsRecurring = Convert.ToBoolean(row["isrecurring"]);
                        }

                        if (!Convert.IsDBNull(row["recurrencetype"]))
                        {
                            task.RecurrencePattern.RecurrenceType = (RecurrenceType)row["recurrencetype"];
                        }

                        // The int cast relies on the stored value being an Int32, which the
                        // exported column type ensures; the reminder time is read only in this
                        // branch.
                        if (!Convert.IsDBNull(row["reminderset"]) && Convert.ToBoolean((int)row["reminderset"]))
                        {
                            task.ReminderSet = true;
                            task.ReminderTime = Convert.ToDateTime(row["reminder"].ToString());
                        }

                        if (!Convert.IsDBNull(row["status"]))
                        {
                            task.Complete = Convert.ToBoolean(row["status"]);
                        }

                        if (!Convert.IsDBNull(row["sensitivity"]))
                        {
                            task.Sensitivity = (OlSensitivity)row["sensitivity"];
                        }

                        if (!Convert.IsDBNull(row["importance"]))
                        {
                            task.Importance = (OlImportance)row["importance"];
                        }

                        // Every row is saved as a freshly constructed Task; no lookup against
                        // tasks already on the device is made here.
                        task.Save();

                        SyncStatus.Step += 1;
                        SyncStatus.Text = string.Format(selmevio.ndWin32.Resource.GetInstance().GetString("MobileSyncGuide.Text.ImportNote"),SyncStatus.Step, SyncStatus.Total);
                        if (this.SyncProgress != null)
                        {
                            this.SyncProgress.Invoke(this, SyncStatus);
                        }

                        if (SyncStatus.Interrupt)
                            return false;

                        Application.DoEvents();
                    }

                    // True is returned only when no handler set Cancel while the rows were being
                    // saved.
                    if (!SyncStatus.Cancel)
                        return true;
                }
            }

            return false;
        }


    }
}
