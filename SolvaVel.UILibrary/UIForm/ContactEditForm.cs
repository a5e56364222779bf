/*
 * Dialog that creates one phone contact. Eight labelled text boxes are laid out in a loop, and the
 * mobile box is prefilled from the constructor argument. OK calls SaveContact, which writes the
 * contact to the phone, clears the computer-side contact cache and closes with DialogResult.OK;
 * Cancel closes with DialogResult.Cancel. ContactForm shows it modally and reloads its list only
 * when the result is OK.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 新建手机联系人：移动电话预先填入给定的号码，确定时写入手机。
    /// 008 SMSForm 的“保存到联系人”按类名从 UILibrary.dll 创建它（参数为号码）并 Show，ContactForm 的新建也用它。
    /// </summary>
    public class ContactEditForm : GuiBaseForm
    {
        /// <summary>
        /// These boxes get their position, name and label in the constructor's loop, and their
        /// order in its array decides the row order.
        /// </summary>
        private readonly TextBox txtFirstName = new TextBox();
        private readonly TextBox txtLastName = new TextBox();
        private readonly TextBox txtFileAs = new TextBox();
        private readonly TextBox txtMobile = new TextBox();
        private readonly TextBox txtHome = new TextBox();
        private readonly TextBox txtWork = new TextBox();
        private readonly TextBox txtEmail = new TextBox();
        private readonly TextBox txtCompany = new TextBox();

        public ContactEditForm(string phoneNumber)
        {
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Contact.Edit.Text");
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(360, 340);
            this.ndGuiPositionData = "180,60,20,55";

            // The three arrays are parallel: index i gives the box, its control name and the
            // resource key of its label, so they must keep the same length and order.
            TextBox[] boxes = { txtFirstName, txtLastName, txtFileAs, txtMobile, txtHome, txtWork, txtEmail, txtCompany };
            string[] names = { "txtFirstName", "txtLastName", "txtFileAs", "txtMobile", "txtHome", "txtWork", "txtEmail", "txtCompany" };
            string[] keys = { "Contact.Label.FirstName", "Contact.Label.LastName", "Contact.Label.FileAs", "Contact.Columns.Mobile", "Contact.Columns.Home", "Contact.Columns.Work", "Contact.Columns.Email", "Contact.Label.Company" };
            for (int i = 0; i < boxes.Length; i++)
            {
                Label label = new Label();
                label.Text = res.GetString(keys[i]);
                // Rows are 30 pixels apart and each box sits 3 pixels above its label; row index
                // 3, the mobile number, has its label at y=140 and its box at y=137.
                label.Location = new Point(25, 50 + i * 30);
                label.Size = new Size(100, 20);
                boxes[i].Name = names[i];
                boxes[i].Location = new Point(130, 47 + i * 30);
                boxes[i].Width = 200;
                this.Controls.Add(label);
                this.Controls.Add(boxes[i]);
            }
            // A null or empty number leaves the mobile box blank, which is what ContactForm passes
            // for a new contact.
            txtMobile.Text = phoneNumber;

            Button ok = new Button();
            ok.Name = "btnOK";
            ok.Text = res.GetString("Common.Button.OK");
            ok.Location = new Point(160, 292);
            // OK has no DialogResult of its own; SaveContact sets OK itself after the write to the
            // phone.
            ok.Click += delegate { SaveContact(); };
            Button cancel = new Button();
            cancel.Name = "btnCancel";
            cancel.Text = res.GetString("Common.Button.Cancel");
            cancel.DialogResult = DialogResult.Cancel;
            cancel.Location = new Point(255, 292);
            cancel.Click += delegate { this.Close(); };
            this.Controls.Add(ok);
            this.Controls.Add(cancel);
            this.AcceptButton = ok;
            this.CancelButton = cancel;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }

        /// <summary>
        /// 写入手机后关闭；没有填显示名称时与手机一样用“姓, 名”
        /// </summary>
        private void SaveContact()
        {
            ContactItem contact = new ContactItem();
            contact.FirstName = txtFirstName.Text.Trim();
            contact.LastName = txtLastName.Text.Trim();
            contact.FileAs = txtFileAs.Text.Trim();
            // A blank display name is built from the non-empty parts of last and first name: Smith
            // and John give "Smith, John", John alone gives "John", and if both are empty it stays
            // empty.
            if (contact.FileAs.Length == 0)
            {
                contact.FileAs = string.Join(", ", Array.FindAll(new string[] { contact.LastName, contact.FirstName }, s => s.Length > 0));
            }
            contact.MobileTelephoneNumber = txtMobile.Text.Trim();
            contact.HomeTelephoneNumber = txtHome.Text.Trim();
            contact.BusinessTelephoneNumber = txtWork.Text.Trim();
            contact.Email1Address = txtEmail.Text.Trim();
            contact.CompanyName = txtCompany.Text.Trim();
            // Contact.Add takes a list, so the single contact is wrapped in a one-item list.
            Contact.Add(new List<ContactItem> { contact });
            // The cache is cleared after every write to the phone, as the import paths in
            // ContactForm also do.
            WindowsComputer.ContactCache.Instance.Clear();
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
    }
}
