/*
 * Moves task items between a connected device and a serialized DataTable file. Export reads all
 * tasks, maps each one to a row with an HTML-wrapped body, and serializes the table. Import
 * deserializes that file, rebuilds each task with its body turned back into plain text through a
 * WebBrowser, and saves it. Both require a connected device, raise SyncProgress after each item
 * and call Application.DoEvents. Import returns false until Export has written the file.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using WindowsMobile;

namespace MobileSyncGuide
{
    public class NoteSync : SyncInterface
    {
        #region 定义变量

        private Device mobile;
        public event EventHandler<SyncProgressEventArgs> SyncProgress;
        public event EventHandler<SyncCompletedEventArgs> SyncCompleted;

        /// <summary>
        /// Holds the full path of note.dat, not a folder: Export writes to it and Import reads from
        /// it.
        /// </summary>
        private string tmpFolder = string.Empty;

        #endregion

        #region 构造/析构函数

        public NoteSync(Device mobile, string tmpFolder)
        {
            this.mobile = mobile;
            this.tmpFolder = System.IO.Path.Combine(tmpFolder, "note.dat");
        }

        #endregion

        #region 接口函数

        /// <summary>
        /// Returns true only when the device is connected, the task list is non-null, no handler
        /// interrupted or cancelled, and serialization succeeded.
        /// </summary>
        public bool Export()
        {
            if (mobile != null && mobile.IsConnected)
            {
                List<Task> items = TaskCollection.GetInstantiated().GetAllTask();
                if (items != null)
                {
                    using (System.Data.DataTable dtNote = new System.Data.DataTable())
                    {
                        // The rowid, summary and categories columns are not filled by the loop
                        // below, so they stay DBNull.
                        dtNote.Columns.Add("rowid", System.Type.GetType("System.Int32"));
                        dtNote.Columns.Add("title", System.Type.GetType("System.String"));
                        dtNote.Columns.Add("summary", System.Type.GetType("System.String"));
                        dtNote.Columns.Add("content", System.Type.GetType("System.String"));
                        dtNote.Columns.Add("creationdate", System.Type.GetType("System.DateTime"));
                        dtNote.Columns.Add("duedate", System.Type.GetType("System.DateTime"));
                        dtNote.Columns.Add("isrecurring", System.Type.GetType("System.Int32"));
                        dtNote.Columns.Add("recurrencetype", System.Type.GetType("System.Int32"));
                        dtNote.Columns.Add("reminderset", System.Type.GetType("System.Int32"));
                        dtNote.Columns.Add("reminder", System.Type.GetType("System.DateTime"));
                        dtNote.Columns.Add("status", System.Type.GetType("System.Int32"));
                        dtNote.Columns.Add("sensitivity", System.Type.GetType("System.Int32"));
                        dtNote.Columns.Add("importance", System.Type.GetType("System.Int32"));
                        dtNote.Columns.Add("categories", System.Type.GetType("System.String"));

                        // One progress object is reused for every item; Step counts written rows
                        // against Total.
                        SyncProgressEventArgs e = new SyncProgressEventArgs(0, items.Count, string.Empty);
                        foreach (Task item in items)
                        {
                            System.Data.DataRow dr = dtNote.NewRow();

                            dr["title"] = item.Subject;

                            if (!string.IsNullOrEmpty(item.Body))
                            {
                                // The body is escaped and wrapped in div elements; an empty body
                                // leaves content as DBNull.
                                dr["content"] = Text2Html(item.Body);
                            }

                            // StartDate and DueDate are written only when set; a missing date
                            // stays DBNull.
                            if (item.StartDate.HasValue) dr["creationdate"] = item.StartDate.Value;
                            if (item.DueDate.HasValue) dr["duedate"] = item.DueDate.Value;
                            // Flags and enum values are stored as Int32, for example true becomes
                            // 1, so Import can cast them back.
                            dr["isrecurring"] = Convert.ToInt32(item.IsRecurring);
                            dr["recurrencetype"] = Convert.ToInt32(item.RecurrencePattern.RecurrenceType);
                            dr["reminderset"] = Convert.ToInt32(item.ReminderSet);
                            if (item.ReminderSet)
                            {
                                // ReminderTime is read only when ReminderSet is true, which relies
                                // on it having a value then.
                                dr["reminder"] = item.ReminderTime.Value;
                            }
                            dr["status"] = Convert.ToInt32(item.Complete);
                            dr["sensitivity"] = Convert.ToInt32(item.Sensitivity);
                            dr["importance"] = Convert.ToInt32(item.Importance);
                            dtNote.Rows.Add(dr);
                            e.Step++;
                            e.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ExportNote", "正在导出任务...( {0}/{1} )"), e.Step, e.Total);
                            if (SyncProgress != null) SyncProgress(this, e);
                            // Interrupt stops at once and no file is written. Cancel is only
                            // checked after the loop and also suppresses the write.
                            if (e.Interrupt) return false;

                            Application.DoEvents();
                        }
                        if (!e.Cancel)
                        {
                            if (Common.Serialize<System.Data.DataTable>(tmpFolder, dtNote))
                                return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns false when the device is not connected or no export file exists. Rows are saved
        /// one by one, so tasks saved before an interrupt are not undone here.
        /// </summary>
        public bool Import()
        {
            if (mobile != null && mobile.IsConnected)
            {
                if (!System.IO.File.Exists(tmpFolder))
                    return false;

                using(System.Data.DataTable dtTask = Common.Deserialize<System.Data.DataTable>(tmpFolder))
                {
                    SyncProgressEventArgs e = new SyncProgressEventArgs(0, dtTask.Rows.Count, string.Empty);
                    foreach (System.Data.DataRow dr in dtTask.Rows)
                    {
                        WindowsMobile.Task task = new Task();
                        task.Subject = dr["title"].ToString();

                        // Convert.ToString turns a DBNull content cell into an empty string, which
                        // FormatNotes returns unchanged.
                        string strBody = FormatNotes(Convert.ToString(dr["content"]));
                        task.Body = strBody;

                        // DBNull.ToString() is empty, so a missing creation date becomes the
                        // current time and a missing due date takes the start date.
                        if (!string.IsNullOrEmpty(dr["creationdate"].ToString()))
                        {
                            task.StartDate = Convert.ToDateTime(dr["creationdate"].ToString());
                        }
                        else
                        {
                            task.StartDate = DateTime.Now;
                        }
                        if (!string.IsNullOrEmpty(dr["duedate"].ToString()))
                        {
                            task.DueDate = Convert.ToDateTime(dr["duedate"].ToString());
                        }
                        else
                        {
                            task.DueDate = task.StartDate;
                        }

                        if (!Convert.IsDBNull(dr["isrecurring"]))
                            task.IsRecurring = Convert.ToBoolean( dr["isrecurring"]);
                        if (!Convert.IsDBNull(dr["recurrencetype"]))
                            task.RecurrencePattern.RecurrenceType = (RecurrenceType)dr["recurrencetype"];
                        // reminderset is unboxed as int to match the Int32 column. The reminder
                        // cell must then hold a date string that Convert.ToDateTime accepts.
                        if (!Convert.IsDBNull(dr["reminderset"]) && Convert.ToBoolean((int)dr["reminderset"]))
                        {
                            task.ReminderSet = true;
                            task.ReminderTime = Convert.ToDateTime(dr["reminder"].ToString());
                        }
                        if (!Convert.IsDBNull(dr["status"]))
                            task.Complete = Convert.ToBoolean(dr["status"]);
                        if (!Convert.IsDBNull(dr["sensitivity"]))
                            task.Sensitivity = (OlSensitivity)dr["sensitivity"];
                        if (!Convert.IsDBNull(dr["importance"]))
                            task.Importance = (OlImportance)dr["importance"];

                        task.Save();
                        e.Step++;
                        e.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ImportNote", "正在写入任务...( {0}/{1} )"), e.Step, e.Total);
                        if (SyncProgress != null) SyncProgress(this, e);
                        if (e.Interrupt) return false;

                        Application.DoEvents();
                    }
                    if (!e.Cancel)
                        return true;
                }
            }
            return false;
        }

        #endregion

        #region 方法
        /// <summary>
        /// Escapes '&amp;' first so the '&amp;' of the later "&amp;lt;" is not escaped again, then
        /// turns each line into a div. For "a\n\nc" the result is
        /// "&lt;div&gt;a&lt;br&gt;&lt;/div&gt;&lt;div&gt;&lt;br&gt;&lt;/div&gt;&lt;div&gt;c&lt;/div&gt;",
        /// and the empty middle div then gets the placeholder br class.
        /// </summary>
        private string Text2Html(string text)
        {
            string html = "";
            try
            {
                text = text.Replace("&", "&amp;");
                text = text.Replace("<", "&lt;");
                html = "<div>" + text.Replace("\n", "<br></div><div>") + "</div>";
                html = html.Replace("<div><br></div>", "<div><br class=\"webkit-block-placeholder\"></div>");
            }
            catch
            {
                ;
            }
            return html;
        }

        /// <summary>
        /// Loads the HTML into a WebBrowser document that is never shown and reads the body's
        /// rendered text, so tags disappear. Each "\r\n\r\n" is then reduced to "\r\n".
        /// </summary>
        private string FormatNotes(string notes)
        {
            if (string.IsNullOrEmpty(notes))
                return string.Empty;

            System.Windows.Forms.WebBrowser webBrowser = new System.Windows.Forms.WebBrowser();

            webBrowser.DocumentText = string.Empty;
            webBrowser.Document.OpenNew(false);
            webBrowser.Document.Write(notes);
            // A missing body or body text yields an empty string.
            if (webBrowser.Document.Body != null && webBrowser.Document.Body.OuterText != null)
                notes = webBrowser.Document.Body.OuterText.Replace("\r\n\r\n", "\r\n");
            else
                notes = "";
            return notes;
        }

        #endregion
    }
}
