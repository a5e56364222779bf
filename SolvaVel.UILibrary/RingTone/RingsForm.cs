/*
 * Lists ringtone files in the phone's documents folder and the storage card's documents folder.
 * The user can add files from the computer or delete selected ones. LoadList rebuilds the list
 * from the phone each time and stores each file's full phone path in the row's Tag. Adding and
 * deleting both work on those paths and then reload the list. AddRing uses the card when present,
 * otherwise checks free space on the phone, and renames on a name clash. Being public and static,
 * AddRing can also be used without the form.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.RingTone
{
    /// <summary>
    /// 铃声：手机上放铃声的文件夹（手机的“我的文档”和存储卡上的“我的文档”，网站下载的铃声也
    /// 传到这里）中的铃声文件。可以从电脑添加铃声和删除手机上的铃声。添加时和网站下载铃声一样：
    /// 有存储卡时放到卡上的“我的文档”，否则放到手机的“我的文档”并先检查剩余空间；重名时加 _1、_2…
    /// </summary>
    public class RingsForm : GuiBaseForm
    {
        /// <summary>
        /// 铃声文件的扩展名
        /// </summary>
        private static readonly string[] RingTypes = { ".mp3", ".wma", ".wav", ".mid" };

        private ListView lvwRings;
        private ndPictureButton btnAdd;
        private ndPictureButton btnDelete;
        private ndPictureButton btn_exit;
        /// <summary>
        /// Shared by every form instance and by the static AddRing for copying files to the phone.
        /// </summary>
        private static FileHelper fileHelper = new FileHelper();

        public RingsForm()
        {
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.lvwRings = new ListView();
            this.btnAdd = new ndPictureButton();
            this.btnDelete = new ndPictureButton();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            this.InitButton(this.btnAdd, "btnAdd", new Point(17, 60), new Size(73, 23));
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Enabled = false;
            this.btnDelete.Location = new Point(95, 60);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.ndGuiPositionData = "20,9,20,9";
            this.btnDelete.Size = new Size(73, 23);
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            // 
            // lvwRings
            // 
            this.lvwRings.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lvwRings.Columns.Add(string.Empty, 220);
            this.lvwRings.Columns.Add(string.Empty, 90);
            this.lvwRings.Columns.Add(string.Empty, 240);
            this.lvwRings.FullRowSelect = true;
            this.lvwRings.Location = new Point(17, 88);
            this.lvwRings.Name = "lvwRings";
            this.lvwRings.Size = new Size(566, 300);
            this.lvwRings.TabIndex = 1;
            this.lvwRings.View = View.Details;
            this.lvwRings.SelectedIndexChanged += new EventHandler(this.lvwRings_SelectedIndexChanged);
            this.InitButton(this.btn_exit, "btn_exit", new Point(510, 400), new Size(73, 26));
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // RingsForm
            // 
            this.ClientSize = new Size(600, 440);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.lvwRings);
            this.Controls.Add(this.btn_exit);
            this.MaximizeBox = false;
            this.Name = "RingsForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            LoadList();
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.RingTone");
            this.lvwRings.Columns[0].Text = MyResource.GetString("Common.Columns.Name");
            this.lvwRings.Columns[1].Text = MyResource.GetString("Common.Columns.Size");
            this.lvwRings.Columns[2].Text = MyResource.GetString("RingTone.Columns.Folder");
            this.btnAdd.LabelText = MyResource.GetString("Common.Button.Add");
            this.btnDelete.LabelText = MyResource.GetString("Common.Button.Delete");
            this.btn_exit.LabelText = MyResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(false, btnAdd, btnDelete, btn_exit);
        }

        /// <summary>
        /// 手机和存储卡上的“我的文档”中的铃声文件；Tag 为手机上的路径
        /// </summary>
        private void LoadList()
        {
            lvwRings.Items.Clear();
            DeviceFolder folder = new DeviceFolder();
            foreach (string path in new string[] { folder.Documents, folder.DocumentsFlashCard })
            {
                // Skips a folder that DeviceFolder doesn't report as present, such as the card
                // folder without a card.
                if (!folder.Contains(path))
                {
                    continue;
                }
                foreach (FileItem file in DirectoryDevice.GetFiles(path))
                {
                    // Extensions are compared in lower case, so "Song.MP3" is listed; other files
                    // are skipped.
                    if (Array.IndexOf(RingTypes, Path.GetExtension(file.FileName).ToLower()) < 0)
                    {
                        continue;
                    }
                    ListViewItem item = lvwRings.Items.Add(file.FileName);
                    item.SubItems.Add(FileUnify.GetSize(file.FileSize));
                    item.SubItems.Add(path);
                    // The Tag is folder plus file name, so folder paths are expected to end with a
                    // separator. btnAdd_Click matches these Tags against AddRing's results to
                    // reselect new files.
                    item.Tag = path + file.FileName;
                }
            }
            // The rebuilt list has nothing selected, so delete stays off until the user selects
            // again.
            btnDelete.Enabled = false;
        }

        private void lvwRings_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnDelete.Enabled = lvwRings.SelectedItems.Count > 0;
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            // Builds a filter such as "...(*.mp3;*.wma;*.wav;*.mid)|*.mp3;*.wma;*.wav;*.mid" from
            // the resource text and RingTypes.
            dlg.Filter = string.Format(MyResource.GetString("Common.Type.SupportFileType"), "(*" + string.Join(";*", RingTypes) + ")") + "|*" + string.Join(";*", RingTypes);
            dlg.Multiselect = true;
            if (dlg.ShowDialog() != DialogResult.OK)
            {
                return;
            }
            this.Cursor = Cursors.WaitCursor;
            List<string> added = new List<string>();
            foreach (string file in dlg.FileNames)
            {
                string ring = AddRing(file);
                if (ring == null)
                {
                    // The first failure stops the rest of the batch, since AddRing has already
                    // shown its message; files copied before it stay on the phone.
                    break;
                }
                added.Add(ring);
            }
            this.Cursor = Cursors.Default;
            LoadList();
            foreach (ListViewItem item in lvwRings.Items)
            {
                // Selects the rows whose phone paths were just added, so the user sees what
                // arrived.
                item.Selected = added.Contains((string)item.Tag);
            }
        }

        /// <summary>
        /// 把电脑上的铃声传到手机，返回手机上的路径；空间不足或复制失败时提示并返回 null
        /// </summary>
        public static string AddRing(string localFile)
        {
            DeviceFolder folder = new DeviceFolder();
            string path = folder.DocumentsFlashCard;
            if (!folder.Contains(path))
            {
                path = folder.Documents;
                // FreeSize is multiplied by 1024 before comparing with the file length in bytes,
                // so it is taken as kilobytes. With 500 free, a 600,000-byte file is refused.
                DeviceInformation.RefreshByType(4);
                if (DeviceInformation.FreeSize * 1024 < new FileInfo(localFile).Length)
                {
                    MessageBox.Show(MyResource.GetString("Ringtone.Message.NoSpaceRoom"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return null;
                }
            }
            string name = Path.GetFileNameWithoutExtension(localFile);
            string ext = Path.GetExtension(localFile);
            string ring = path + name + ext;
            // Tries "name.ext", then "name_1.ext", "name_2.ext" and so on until no file with that
            // path exists on the phone.
            for (int i = 1; FileDevice.Exists(ring); i++)
            {
                ring = path + name + "_" + i + ext;
            }
            if (!fileHelper.CopyToDevice(localFile, ring))
            {
                MessageBox.Show(MyResource.GetString("FileManage.CopyError") + "\r\n" + localFile, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return null;
            }
            return ring;
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (lvwRings.SelectedItems.Count == 0
                || MessageBox.Show(MyResource.GetString("Common.Message.DeleteConfirm"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
            {
                return;
            }
            List<string> failed = new List<string>();
            foreach (ListViewItem item in lvwRings.SelectedItems)
            {
                // Every selected file is tried; failures are collected rather than stopping, then
                // reported together after the list is reloaded.
                if (!FileDevice.Delete((string)item.Tag))
                {
                    failed.Add((string)item.Tag);
                }
            }
            LoadList();
            if (failed.Count > 0)
            {
                MessageBox.Show(MyResource.GetString("FileManage.Message.DeleteFail") + "\r\n" + string.Join("\r\n", failed.ToArray()), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
