/*
 * Looks up a phone number on the computer alone. The constructor builds a fixed layout: an input
 * box, three value labels and a result line. The search button or Enter calls Search, which asks
 * CallerLocation.Instance about the trimmed number and writes city, area code and postcode into
 * the labels. An empty city counts as not found and shows a message line.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsComputer;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 号码归属地：输入电话号码，用 WindowsComputer.CallerLocation 查出区号、归属地和邮编；不需要手机
    /// </summary>
    public class SearchLocation : GuiBaseForm
    {
        /// <summary>
        /// The four result labels are kept as fields because Search rewrites them on every lookup,
        /// replacing whatever the previous lookup showed.
        /// </summary>
        private readonly TextBox txtNumber = new TextBox();
        private readonly Label lblCode = new Label();
        private readonly Label lblCity = new Label();
        private readonly Label lblPost = new Label();
        private readonly Label lblResult = new Label();

        public SearchLocation()
        {
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Main.Button.Location");
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(380, 240);
            this.ndGuiPositionData = "180,60,20,55";

            Label lblNumber = new Label { Text = res.GetString("SearchLocation.Label.Number"), Location = new Point(30, 55), AutoSize = true };
            txtNumber.Name = "txtNumber";
            txtNumber.Location = new Point(120, 52);
            txtNumber.Width = 150;
            Button search = new Button { Name = "btnSearch", Text = res.GetString("SearchLocation.Button.Search"), Location = new Point(280, 51) };
            search.Click += delegate { Search(); };
            this.Controls.Add(lblNumber);
            this.Controls.Add(txtNumber);
            this.Controls.Add(search);

            // The three arrays are read by the same index, so each value label pairs with its
            // caption key and control name. Rows sit 25 pixels apart, giving y = 92, 117 and 142,
            // with the result line below at 167.
            Label[] values = { lblCity, lblCode, lblPost };
            string[] keys = { "SearchLocation.Label.City", "SearchLocation.Label.Code", "SearchLocation.Label.Post" };
            string[] names = { "lblCity", "lblCode", "lblPost" };
            for (int i = 0; i < values.Length; i++)
            {
                this.Controls.Add(new Label { Text = res.GetString(keys[i]), Location = new Point(30, 92 + i * 25), AutoSize = true });
                values[i].Name = names[i];
                values[i].Location = new Point(120, 92 + i * 25);
                values[i].Size = new Size(230, 20);
                this.Controls.Add(values[i]);
            }
            lblResult.Name = "lblResult";
            lblResult.Location = new Point(30, 167);
            lblResult.Size = new Size(320, 20);
            this.Controls.Add(lblResult);

            Button close = new Button { Text = res.GetString("Common.Button.Close"), Location = new Point(280, 197) };
            close.Click += delegate { this.Close(); };
            this.Controls.Add(close);
            // Enter runs the search and Esc closes the form.
            this.AcceptButton = search;
            this.CancelButton = close;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }

        /// <summary>
        /// 查询输入的号码；查不到时提示
        /// </summary>
        private void Search()
        {
            // Trimming lets a number typed with surrounding spaces still match.
            PhoneInLocation info = CallerLocation.Instance.GetLocationInfo(txtNumber.Text.Trim());
            lblCity.Text = info.City;
            lblCode.Text = info.Code;
            lblPost.Text = info.Post;
            // The message line is set on every search, so a number that is found clears a
            // not-found message left by an earlier lookup.
            lblResult.Text = info.City.Length == 0 ? Resource.GetInstance().GetString("SearchLocation.Message.NotFound") : string.Empty;
        }
    }
}
