/*
 * Shows a phone's registry values as a tree of opened keys beside a list of the selected key's
 * values. Keys can't be enumerated, so the path box is the only way in. btnOpen_Click maps the
 * first path part to a root node by name and reads the key. If the key has values, it adds any
 * missing nodes along the path and selects the last one. ShowValues rebuilds the key path from a
 * node's FullPath and its root's Tag, then fills the list through ReadKey.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.Regedit
{
    /// <summary>
    /// 注册表：左边是手机的三个根键和打开过的键，右边是选中键的值（名称、类型、数据）。
    /// 手机只能按路径读出一个键的值（RegistryKey），不能列出子键，所以键由上方的路径框打开，
    /// 如 "HKEY_CURRENT_USER\ControlPanel\Owner"；没有值的键不加入树。
    /// </summary>
    public class RegeditForm : GuiBaseForm
    {
        /// <summary>
        /// Value type numbers that are shown by name; any other type is shown as its number.
        /// </summary>
        private const int REG_SZ = 1;
        private const int REG_DWORD = 4;

        private TreeView tvwKeys;
        private ListView lvwValues;
        private TextBox txtKey;
        private ndPictureButton btnOpen;
        private ndPictureButton btn_exit;

        public RegeditForm()
        {
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.tvwKeys = new TreeView();
            this.lvwValues = new ListView();
            this.txtKey = new TextBox();
            this.btnOpen = new ndPictureButton();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            // 
            // txtKey
            // 
            this.txtKey.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.txtKey.Location = new Point(17, 61);
            this.txtKey.Name = "txtKey";
            this.txtKey.Size = new Size(585, 21);
            this.txtKey.TabIndex = 0;
            this.txtKey.KeyDown += new KeyEventHandler(this.txtKey_KeyDown);
            this.btnOpen.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.InitButton(this.btnOpen, "btnOpen", new Point(610, 60), new Size(73, 23));
            this.btnOpen.Click += new EventHandler(this.btnOpen_Click);
            // 
            // tvwKeys
            // 
            this.tvwKeys.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            this.tvwKeys.HideSelection = false;
            this.tvwKeys.Location = new Point(17, 88);
            this.tvwKeys.Name = "tvwKeys";
            this.tvwKeys.Size = new Size(220, 340);
            this.tvwKeys.TabIndex = 1;
            this.tvwKeys.AfterSelect += new TreeViewEventHandler(this.tvwKeys_AfterSelect);
            // 
            // lvwValues
            // 
            this.lvwValues.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lvwValues.Columns.Add(string.Empty, 140);
            this.lvwValues.Columns.Add(string.Empty, 90);
            this.lvwValues.Columns.Add(string.Empty, 200);
            this.lvwValues.FullRowSelect = true;
            this.lvwValues.Location = new Point(243, 88);
            this.lvwValues.Name = "lvwValues";
            this.lvwValues.Size = new Size(440, 340);
            this.lvwValues.TabIndex = 2;
            this.lvwValues.View = View.Details;
            this.InitButton(this.btn_exit, "btn_exit", new Point(610, 440), new Size(73, 26));
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // RegeditForm
            // 
            this.ClientSize = new Size(700, 480);
            this.Controls.Add(this.txtKey);
            this.Controls.Add(this.btnOpen);
            this.Controls.Add(this.tvwKeys);
            this.Controls.Add(this.lvwValues);
            this.Controls.Add(this.btn_exit);
            this.Name = "RegeditForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.Resizeable = true;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        protected override void InitControls()
        {
            base.InitControls();
            tvwKeys.Nodes.Clear();
            AddHive("HKEY_CLASSES_ROOT", Registry.ClassesRoot);
            AddHive("HKEY_CURRENT_USER", Registry.CurrentUser);
            AddHive("HKEY_LOCAL_MACHINE", Registry.LocalMachine);
        }

        private void AddHive(string name, Registry hive)
        {
            // The node key equals the root name, so btnOpen_Click can find it by the upper-cased
            // first path part; the Tag carries the root for ReadKey.
            tvwKeys.Nodes.Add(name, name).Tag = hive;
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.Regedit");
            this.lvwValues.Columns[0].Text = MyResource.GetString("Common.Columns.Name");
            this.lvwValues.Columns[1].Text = MyResource.GetString("Common.Columns.Type");
            this.lvwValues.Columns[2].Text = MyResource.GetString("Regedit.Columns.Data");
            this.btnOpen.LabelText = MyResource.GetString("Regedit.Button.Open");
            this.btn_exit.LabelText = MyResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true, btnOpen, btn_exit);
        }

        private void txtKey_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                btnOpen_Click(sender, EventArgs.Empty);
                // Keeps the Enter key from reaching the text box once the key has been opened.
                e.SuppressKeyPress = true;
            }
        }

        /// <summary>
        /// 打开路径框中的键：路径以根键名开头，键有值时加入树并选中
        /// </summary>
        private void btnOpen_Click(object sender, EventArgs e)
        {
            string[] parts = txtKey.Text.Trim().Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
            // A bare root such as "HKEY_CURRENT_USER" has one part and is refused, as is an
            // unknown root name.
            TreeNode node = parts.Length > 1 ? tvwKeys.Nodes[parts[0].ToUpper()] : null;
            // The key is read here only to check that it has values, so a key without values is
            // never added to the tree.
            if (node == null || ReadKey((Registry)node.Tag, string.Join("\\", parts, 1, parts.Length - 1)).Length == 0)
            {
                MessageBox.Show(MyResource.GetString("Regedit.Message.NoKey"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // Walks down from the root and reuses children that match case-insensitively, so
            // opening "hkey_current_user\controlpanel\owner" after "...\ControlPanel\Owner" adds
            // no nodes.
            for (int i = 1; i < parts.Length; i++)
            {
                TreeNode child = null;
                foreach (TreeNode n in node.Nodes)
                {
                    if (string.Equals(n.Text, parts[i], StringComparison.OrdinalIgnoreCase))
                    {
                        child = n;
                        break;
                    }
                }
                node = child ?? node.Nodes.Add(parts[i]);
            }
            // Setting SelectedNode raises AfterSelect when the selection changes; the explicit
            // ShowValues call also covers a node that was already selected.
            tvwKeys.SelectedNode = node;
            ShowValues(node);
        }

        private void tvwKeys_AfterSelect(object sender, TreeViewEventArgs e)
        {
            ShowValues(e.Node);
        }

        /// <summary>
        /// 列出节点所在键的值
        /// </summary>
        private void ShowValues(TreeNode node)
        {
            TreeNode hive = node;
            while (hive.Parent != null)
            {
                hive = hive.Parent;
            }
            // For "HKEY_CURRENT_USER\ControlPanel\Owner", removing the root text and the leading
            // backslash leaves "ControlPanel\Owner"; a root node gives an empty path.
            string path = node.FullPath.Substring(hive.Text.Length).TrimStart('\\');
            txtKey.Text = node.FullPath;
            lvwValues.Items.Clear();
            foreach (ListViewItem item in ReadKey((Registry)hive.Tag, path))
            {
                lvwValues.Items.Add(item);
            }
        }

        private static ListViewItem[] ReadKey(Registry hive, string path)
        {
            List<ListViewItem> items = new List<ListViewItem>();
            // Each call opens the key afresh and builds one row per value: name, type name and
            // data text.
            RegistryKey key = new RegistryKey(hive, path, RegistryType.KEY_READ);
            foreach (KeyValuePair<string, ValueItem> value in key.ValueCollection)
            {
                ListViewItem item = new ListViewItem(value.Key);
                item.SubItems.Add(TypeName(value.Value.ValueType));
                item.SubItems.Add(DataText(value.Value));
                items.Add(item);
            }
            return items.ToArray();
        }

        private static string TypeName(int type)
        {
            switch (type)
            {
                case REG_SZ: return "REG_SZ";
                case REG_DWORD: return "REG_DWORD";
                default: return type.ToString();
            }
        }

        /// <summary>
        /// 数据的显示：文字原样，DWORD 为 "0x0000000a (10)"，其余为十六进制字节
        /// </summary>
        private static string DataText(ValueItem value)
        {
            byte[] data = value.ValueData ?? new byte[0];
            if (value.ValueType == REG_SZ)
            {
                // String data is UTF-16 with a terminating null, which TrimEnd removes, e.g. bytes
                // "4F 00 6B 00 00 00" show as "Ok".
                return Encoding.Unicode.GetString(data).TrimEnd('\0');
            }
            if (value.ValueType == REG_DWORD && data.Length >= 4)
            {
                // The first four bytes are read in the machine's byte order, so "0A 00 00 00"
                // gives "0x0000000a (10)". A negative int shows its unsigned value, e.g. -1 gives
                // "0xffffffff (4294967295)".
                int n = BitConverter.ToInt32(data, 0);
                return string.Format("0x{0:x8} ({1})", n, (uint)n);
            }
            // Other types, and a DWORD shorter than four bytes, show as spaced hex bytes such as
            // "01 02 0A".
            return BitConverter.ToString(data).Replace("-", " ");
        }
    }
}
