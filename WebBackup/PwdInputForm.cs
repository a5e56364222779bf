/*
 * Runs a modal password prompt. ShowInputDialog builds and sizes the form, fills in the label,
 * default text and mask character, shows it, and copies the entry back through ref parameters. OK
 * trims the text and closes with DialogResult.OK; Cancel or any other close reports Cancel and
 * returns an empty value. SetInterface loads the localized texts, and SetSkinInterface loads the
 * skin images and then rebuilds the window region from the background.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using selmevio.ndWin32;
using PriviZo.Windows.Controls;

namespace WebBackup
{
    public partial class PwdInputForm : GuiBaseForm
    {
        /// <summary>
        /// Copied to isChecked by ShowInputDialog; nothing here sets it, so callers receive false.
        /// </summary>
        private bool IsChecked;

        /// <summary>
        /// Holds the trimmed text only after OK; otherwise it stays empty and ShowInputDialog hands
        /// back an empty string.
        /// </summary>
        private string value = String.Empty;

        private bool IsBackup = true;        

        public PwdInputForm()
        {
            InitializeComponent();
            
            // Default result, so any close other than OK reports Cancel.
            this.DialogResult = DialogResult.Cancel;
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            
            this.lblInputPW.Text = Resource.GetInstance().GetString("WebBackup.InputPassword");
         
            this.btnOK.Text = Resource.GetInstance().GetString("Common.Button.OK");
            this.btnCancel.Text = Resource.GetInstance().GetString("Common.Button.Cancel");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();

            this.ndGuiBackground = MyResourceDLL.GetImage("background_white_small");
            
            this.btnOK.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            this.btnOK.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            this.btnOK.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            
            this.btnCancel.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            this.btnCancel.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            this.btnCancel.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            
            this.btn_minimize.MouseDownImage = MyResourceDLL.GetImage("minimize_d");
            this.btn_minimize.MouseHoverImage = MyResourceDLL.GetImage("minimize_h");
            this.btn_minimize.MouseLeaveImage = MyResourceDLL.GetImage("minimize");
            
            this.btn_maximize.MouseDownImage = MyResourceDLL.GetImage("maximize_d");
            this.btn_maximize.MouseHoverImage = MyResourceDLL.GetImage("maximize_h");
            this.btn_maximize.MouseLeaveImage = MyResourceDLL.GetImage("maximize");
            
            this.btn_close.MouseDownImage = MyResourceDLL.GetImage("close_d");
            this.btn_close.MouseHoverImage = MyResourceDLL.GetImage("close_h");
            this.btn_close.MouseLeaveImage = MyResourceDLL.GetImage("close");

            // Rebuilds the window region right after the new background is assigned, since the
            // resize handler otherwise runs only when the size changes.
            PwdInputForm_Resize(null, null);
        }
        
        public static DialogResult ShowInputDialog(string title, string defaultValue, ref string value, char passwordChar, bool checkable, ref bool isChecked, string checkText, bool blnBackup)
        {
            isChecked = false;
            PwdInputForm dlg = new PwdInputForm();
            
            if (blnBackup)
            {
                // Backup mode uses a taller window, 315 pixels instead of 190.
                dlg.Size = new Size(356, 315);
            }
            else
            {
                dlg.Size = new Size(356, 190);                         
            }
            
            dlg.lblInputPW.Text = title;

            dlg.txtPassword.Text = defaultValue;
            dlg.txtPassword.PasswordChar = passwordChar;

            dlg.IsBackup = blnBackup;           

            dlg.txtPassword.Focus();
                       
            // Blocks until the dialog closes; value and isChecked are copied back afterwards
            // whatever the result.
            DialogResult result  = dlg.ShowDialog();
            value = dlg.value;
            isChecked = dlg.IsChecked;
            return result;
        }
        
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Surrounding whitespace is removed, so an entry of only spaces comes back as an empty
            // string.
            this.value = this.txtPassword.Text.Trim();
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
        
        private void PwdInputForm_Resize(object sender, EventArgs e)
        {
            // Passes the form and its current background to BitmapRegion.CreateControlRegion on
            // every size change.
            BitmapRegion.CreateControlRegion(this, ndGuiBackground);
        }
    }
}
