/*
 * Manages the phone's task list. The constructor builds a docked list and button strip, and the
 * Load event fills the list through LoadTasks, which stores each Task in its item's Tag. Add and
 * Edit, from a button or a double-click, open the nested TaskEditForm. That form copies its fields
 * into the Task and calls task.Save only on OK, and only then is the list reloaded from the phone.
 * Export and import go through NoteSync with the connected device and a folder the user chooses;
 * import reloads the list afterwards.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using selmevio.ndWin32;
using WebBackup;
using WindowsMobile;

namespace SolvaVel.UILibrary
{
    /// <summary>
    /// 任务：手机上的任务列表，新建、编辑（写回手机），以及用 NoteSync 导出到 note.dat 和从 note.dat 导入
    /// </summary>
    public class WmNote : GuiBaseForm
    {
        /// <summary>
        /// Each item carries its Task in Tag, which EditTask reads back.
        /// </summary>
        private readonly ListView lvwTask = new ListView();
        private readonly FlowLayoutPanel pnlButtons = new FlowLayoutPanel();

        public WmNote()
        {
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Main.Button.Task");
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(674, 477);
            // The padding leaves a 60-pixel band above the docked button strip and list.
            this.Padding = new Padding(17, 60, 17, 17);
            this.ndGuiPositionData = "185,70,39,73";
            this.Resizeable = true;

            lvwTask.Name = "lvwTask";
            // The Fill list is added to Controls before the Top panel. WinForms docks later-added
            // controls first, so the panel takes its strip and the list fills the rest.
            lvwTask.Dock = DockStyle.Fill;
            lvwTask.View = View.Details;
            lvwTask.FullRowSelect = true;
            // With HideSelection off, the selected row stays visible when a button takes focus.
            // With MultiSelect off, at most one item is selected: the one EditTask opens.
            lvwTask.HideSelection = false;
            lvwTask.MultiSelect = false;
            lvwTask.Columns.Add(res.GetString("Task.Columns.Subject"), 220);
            lvwTask.Columns.Add(res.GetString("Task.Columns.StartDate"), 100);
            lvwTask.Columns.Add(res.GetString("Task.Columns.DueDate"), 100);
            lvwTask.Columns.Add(res.GetString("Task.Columns.Importance"), 80);
            lvwTask.Columns.Add(res.GetString("Task.Columns.Status"), 90);
            // Double-clicking a row runs the same EditTask as the edit button.
            lvwTask.DoubleClick += delegate { EditTask(); };

            pnlButtons.Dock = DockStyle.Top;
            pnlButtons.Height = 34;
            AddButton(pnlButtons, "btnAdd", "Common.Button.Add", delegate { AddTask(); });
            AddButton(pnlButtons, "btnEdit", "Common.Button.Edit", delegate { EditTask(); });
            AddButton(pnlButtons, "btnRefresh", "Common.Button.Refresh", delegate { LoadTasks(); });
            AddButton(pnlButtons, "btnImport", "Common.Button.Import", delegate { ImportTasks(); });
            AddButton(pnlButtons, "btnExport", "Common.Button.Export", delegate { ExportTasks(); });

            this.Controls.Add(lvwTask);
            this.Controls.Add(pnlButtons);
            // Tasks are read when the form loads, not in the constructor.
            this.Load += delegate { LoadTasks(); };
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true);
        }

        private static string DateText(DateTime? date)
        {
            // A missing date shows as an empty cell; other dates use the current culture's short
            // date format.
            return date.HasValue ? date.Value.ToShortDateString() : string.Empty;
        }

        /// <summary>
        /// 从手机读取全部任务
        /// </summary>
        private void LoadTasks()
        {
            Resource res = Resource.GetInstance();
            lvwTask.BeginUpdate();
            lvwTask.Items.Clear();
            foreach (Task task in TaskCollection.GetInstantiated().GetAllTask())
            {
                // The importance caption key is the enum value's name with its first 12 characters
                // removed, the length of olImportance. For example, a value named olImportanceHigh
                // reads the key Task.Importance.High.
                ListViewItem item = new ListViewItem(new string[]
                {
                    task.Subject,
                    DateText(task.StartDate),
                    DateText(task.DueDate),
                    res.GetString("Task.Importance." + task.Importance.ToString().Substring("olImportance".Length)),
                    res.GetString(task.Complete ? "Task.Status.Complete" : "Task.Status.Active")
                });
                // Storing the Task lets EditTask pass the same object to the edit form.
                item.Tag = task;
                lvwTask.Items.Add(item);
            }
            lvwTask.EndUpdate();
        }

        private void AddTask()
        {
            Task task = new Task();
            // A new task starts with both dates set to today, so both date boxes open ticked.
            task.StartDate = DateTime.Today;
            task.DueDate = DateTime.Today;
            // If the dialog is cancelled, nothing is saved or reloaded.
            if (TaskEditForm.Edit(this, task))
            {
                LoadTasks();
            }
        }

        private void EditTask()
        {
            // Nothing happens when no row is selected.
            if (lvwTask.SelectedItems.Count == 0)
            {
                return;
            }
            // The edit form changes the Task object from Tag directly, and LoadTasks then rebuilds
            // every row from the phone.
            if (TaskEditForm.Edit(this, (Task)lvwTask.SelectedItems[0].Tag))
            {
                LoadTasks();
            }
        }

        private static void ShowInfo(string text)
        {
            // The message box is shown without an owner window.
            MessageBox.Show(text, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// NoteSync 把全部任务写到选择的文件夹下的 note.dat
        /// </summary>
        private void ExportTasks()
        {
            string folder;
            using (FolderBrowserDialog dialog = new FolderBrowserDialog())
            {
                // Cancelling the folder dialog exports nothing.
                if (dialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                folder = dialog.SelectedPath;
            }
            // NoteSync gets the device and the chosen folder. Its true or false result picks the
            // completed or the failed message.
            bool done = new NoteSync(Device.Instance, folder).Export();
            ShowInfo(Resource.GetInstance().GetString(done ? "Backup.Completed" : "Application.Message.HandleFail"));
        }

        /// <summary>
        /// NoteSync 把选择的 note.dat 里的任务添加到手机
        /// </summary>
        private void ImportTasks()
        {
            string file;
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Filter = Resource.GetInstance().GetString("Task.Backup.Filter");
                if (dialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                file = dialog.FileName;
            }
            // Only the folder of the chosen file is passed to NoteSync; the file name itself is
            // not used.
            bool done = new NoteSync(Device.Instance, Path.GetDirectoryName(file)).Import();
            // The list is reloaded before the message whether or not the import succeeded.
            LoadTasks();
            ShowInfo(Resource.GetInstance().GetString(done ? "Task.Message.Imported" : "Application.Message.HandleFail"));
        }

        /// <summary>
        /// 编辑一个任务的主题、开始和截止日期、重要性、完成与内容，确定时写入手机
        /// </summary>
        private class TaskEditForm : Form
        {
            /// <summary>
            /// The Task being edited; Save writes the form's values straight into this object.
            /// </summary>
            private readonly Task task;
            private readonly TextBox txtSubject = new TextBox();
            private readonly DateTimePicker dtpStart = new DateTimePicker();
            private readonly DateTimePicker dtpDue = new DateTimePicker();
            private readonly ComboBox cboImportance = new ComboBox();
            private readonly CheckBox chkComplete = new CheckBox();
            private readonly TextBox txtBody = new TextBox();

            /// <summary>
            /// The form is disposed when the dialog closes, and true is returned only for
            /// DialogResult.OK.
            /// </summary>
            public static bool Edit(IWin32Window owner, Task task)
            {
                using (TaskEditForm form = new TaskEditForm(task))
                {
                    return form.ShowDialog(owner) == DialogResult.OK;
                }
            }

            private TaskEditForm(Task task)
            {
                this.task = task;
                Resource res = Resource.GetInstance();
                this.Text = res.GetString("Main.Button.Task");
                this.FormBorderStyle = FormBorderStyle.FixedDialog;
                this.MaximizeBox = false;
                this.MinimizeBox = false;
                this.StartPosition = FormStartPosition.CenterParent;
                this.ClientSize = new Size(360, 330);

                // The three arrays pair by index. Rows are 30 pixels apart, with each label 3
                // pixels lower than its field, so the last row sits at y = 135 and the body box
                // starts below it at 165.
                Control[] fields = { txtSubject, dtpStart, dtpDue, cboImportance, chkComplete };
                string[] names = { "txtSubject", "dtpStart", "dtpDue", "cboImportance", "chkComplete" };
                string[] keys = { "Task.Columns.Subject", "Task.Columns.StartDate", "Task.Columns.DueDate", "Task.Columns.Importance", "Task.Status.Complete" };
                for (int i = 0; i < fields.Length; i++)
                {
                    Label label = new Label();
                    label.Text = res.GetString(keys[i]);
                    label.Location = new Point(15, 18 + i * 30);
                    label.Size = new Size(100, 20);
                    fields[i].Name = names[i];
                    fields[i].Location = new Point(120, 15 + i * 30);
                    fields[i].Width = 220;
                    this.Controls.Add(label);
                    this.Controls.Add(fields[i]);
                }
                txtBody.Name = "txtBody";
                txtBody.Multiline = true;
                txtBody.ScrollBars = ScrollBars.Vertical;
                txtBody.Location = new Point(15, 165);
                txtBody.Size = new Size(325, 115);
                this.Controls.Add(txtBody);

                txtSubject.Text = task.Subject;
                SetDate(dtpStart, task.StartDate);
                SetDate(dtpDue, task.DueDate);
                cboImportance.DropDownStyle = ComboBoxStyle.DropDownList;
                foreach (string level in new string[] { "Low", "Normal", "High" })
                {
                    cboImportance.Items.Add(res.GetString("Task.Importance." + level));
                }
                // The combo lists Low, Normal and High in that order and is indexed by the enum's
                // integer value, so those values must be 0, 1 and 2. Save casts the index back the
                // same way.
                cboImportance.SelectedIndex = (int)task.Importance;
                chkComplete.Checked = task.Complete;
                txtBody.Text = task.Body;

                Button ok = new Button();
                ok.Name = "btnOK";
                ok.Text = res.GetString("Common.Button.OK");
                ok.Location = new Point(170, 292);
                // OK has no DialogResult of its own. Save sets one after task.Save, which closes
                // the dialog and makes Edit return true.
                ok.Click += delegate { Save(); };
                Button cancel = new Button();
                cancel.Name = "btnCancel";
                cancel.Text = res.GetString("Common.Button.Cancel");
                // Cancel closes with DialogResult.Cancel, so Save is never called and Edit returns
                // false.
                cancel.DialogResult = DialogResult.Cancel;
                cancel.Location = new Point(265, 292);
                this.Controls.Add(ok);
                this.Controls.Add(cancel);
                this.AcceptButton = ok;
                this.CancelButton = cancel;
            }

            /// <summary>
            /// 没有日期时不勾选
            /// </summary>
            private static void SetDate(DateTimePicker picker, DateTime? date)
            {
                picker.Format = DateTimePickerFormat.Short;
                picker.ShowCheckBox = true;
                // A picker always needs a value, so a missing date shows today with the box
                // unticked.
                picker.Value = date ?? DateTime.Today;
                picker.Checked = date.HasValue;
            }

            private static DateTime? GetDate(DateTimePicker picker)
            {
                // An unticked box yields null; a ticked one gives the date with its time part
                // dropped.
                return picker.Checked ? picker.Value.Date : (DateTime?)null;
            }

            private void Save()
            {
                // All fields are copied into the Task before task.Save writes it to the phone.
                task.Subject = txtSubject.Text;
                task.StartDate = GetDate(dtpStart);
                task.DueDate = GetDate(dtpDue);
                task.Importance = (OlImportance)cboImportance.SelectedIndex;
                task.Complete = chkComplete.Checked;
                task.Body = txtBody.Text;
                task.Save();
                this.DialogResult = DialogResult.OK;
            }
        }
    }
}
