/*
 * Moves contacts between the connected device and a folder of vCard files. Export reads every
 * device contact, maps its name, organization, phones, addresses, e-mails and picture onto a
 * vCardTool, and writes one .vcf per contact into tmpFolder\Contact. Import parses every .vcf
 * there back into ContactItem objects, using the helper methods to pick phones and addresses by
 * type flag and to place untyped numbers. It shrinks photos with MakeThumbnail and then adds the
 * contacts to the device in batches of 50. Both methods report through a SyncProgressEventArgs and
 * return false when Interrupt is set after a report.
 */
using System;
using System.Collections.Generic;
using System.Text;
using WindowsMobile;

using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;

namespace MobileSyncGuide
{
    /// <summary>
    /// 联络人同步
    /// </summary>
    public class ContactSync:SyncInterface
    {
        /// <summary>
        /// Connection checked by Export and Import; both return false unless it is non-null and
        /// connected.
        /// </summary>
        private Device mobile=null;
        /// <summary>
        /// Used as given; contacts are written to and read from its Contact subfolder.
        /// </summary>
        private string tmpFolder = string.Empty;

        public ContactSync(Device mobile, string tmpFolder)
        {
            this.mobile = mobile;
            this.tmpFolder = tmpFolder;
        }

        #region 事件
        /// <summary>
        /// Backing delegates for the events; they are null when nothing is subscribed, so each
        /// raise checks for null first.
        /// </summary>
        private EventHandler<SyncProgressEventArgs> progressChanged;
        private EventHandler<SyncCompletedEventArgs> completed;

        public event EventHandler<SyncProgressEventArgs> SyncProgress
        {
            add
            {
                this.progressChanged = (EventHandler<SyncProgressEventArgs>)Delegate.Combine(this.progressChanged, value);
            }
            remove
            {
                this.progressChanged = (EventHandler<SyncProgressEventArgs>)Delegate.Remove(this.progressChanged, value);
            }
        }

        public event EventHandler<SyncCompletedEventArgs> SyncCompleted
        {
            add
            {
                this.completed = (EventHandler<SyncCompletedEventArgs>)Delegate.Combine(this.completed, value);
            }
            remove
            {
                this.completed = (EventHandler<SyncCompletedEventArgs>)Delegate.Remove(this.completed, value);
            }
        }
        #endregion 事件

        #region SyncInterface 成员

        /// <summary>
        /// Writes one .vcf file per device contact into tmpFolder\Contact. It returns true after a
        /// full run and false when interrupted or when no phone is connected.
        /// </summary>
        public bool Export()
        {
            if (this.mobile != null && this.mobile.IsConnected)
            {
                // Total is the device contact count, and Step advances once per file written.
                List<ContactItem> contacts = Contact.GetContact();
                SyncProgressEventArgs args = new SyncProgressEventArgs(0, contacts.Count, string.Empty);
                args.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.CreateVcard", "正在生成vCard文件...( {0}/{1} )"), args.Step, args.Total);
                foreach (ContactItem contact in contacts)
                {
                    vCardTool vcard = new vCardTool();
                    // Only the last and first names are carried over; the three other name parts
                    // are left empty.
                    Name name = new Name(contact.LastName, contact.FirstName, string.Empty, string.Empty, string.Empty);
                    vcard.Name = name;
                    // FileAs also becomes the file name below, after the characters Windows
                    // forbids in file names are replaced with underscores.
                    vcard.FormattedName = contact.FileAs;

                    // Company, department and office are packed into one semicolon-separated
                    // Organization value, which Import splits on ';' into the same three fields.
                    // For example, company A with department B and an empty office gives A;B;.
                    if (contact.CompanyName.Length > 0)
                        vcard.Organization = contact.CompanyName + ";" + contact.DepartMent + ";" + contact.OfficeLocation;

                    if (contact.JobTitle.Length > 0)
                        vcard.Title = contact.JobTitle;

                    if (contact.WebPage.Length > 0)
                        vcard.WorkURL = contact.WebPage;

                    if (contact.BodyText.Length > 0)
                        vcard.NoteText = contact.BodyText;

                    // Birthday is held as text and parsed with Convert.ToDateTime, which throws on
                    // text it cannot read and so ends the export.
                    if (contact.Birthday.Length > 0)
                        vcard.BirthDate = Convert.ToDateTime(contact.Birthday);

                    if (!string.IsNullOrEmpty(contact.Categories))
                        vcard.Category = contact.Categories;
                    //电话号码
                    if (contact.MobileTelephoneNumber.Length > 0)
                        vcard.PhoneNumbers.Add(PhoneNumberType_enum.Cellular, contact.MobileTelephoneNumber);
                    if (contact.HomeTelephoneNumber.Length > 0)
                        vcard.PhoneNumbers.Add(PhoneNumberType_enum.Home, contact.HomeTelephoneNumber);
                    if (contact.BusinessTelephoneNumber.Length > 0)
                        vcard.PhoneNumbers.Add(PhoneNumberType_enum.Work, contact.BusinessTelephoneNumber);
                    // The mobile number is written a second time as Preferred|Voice. The Cellular
                    // entry is added first, and GetPhoneEx returns the first match, so on import
                    // MobileTelephoneNumber comes from the Cellular entry.
                    if (contact.MobileTelephoneNumber.Length > 0)
                        vcard.PhoneNumbers.Add(PhoneNumberType_enum.Preferred | PhoneNumberType_enum.Voice, contact.MobileTelephoneNumber);
                    // Fax|Work carries both flags, which is the exact combination Import looks up
                    // for BusinessFaxNumber.
                    if (contact.BusinessFaxNumber.Length > 0)
                        vcard.PhoneNumbers.Add(PhoneNumberType_enum.Fax | PhoneNumberType_enum.Work, contact.BusinessFaxNumber);//工作传真
                    if (contact.CarTelephoneNumber.Length > 0)
                        vcard.PhoneNumbers.Add(PhoneNumberType_enum.Car, contact.CarTelephoneNumber);
                    //地址
                    if (contact.BusinessAddress.Length > 0)
                        vcard.Addresses.Add(DeliveryAddressType_enum.Work, string.Empty, string.Empty, contact.BusinessAddressStreet, contact.BusinessAddressCity, contact.BusinessAddressState, contact.BusinessAddressCode, contact.BusinessAddressCountry);
                    // The combined address text only decides whether an address is written; the
                    // separate street, city, state, code and country parts are what go into the
                    // card. Work, Home and NotSpecified are the types GetAddress looks for on
                    // import.
                    if (contact.HomeAddress.Length > 0)
                        vcard.Addresses.Add(DeliveryAddressType_enum.Home, string.Empty, string.Empty, contact.HomeAddressStreet, contact.HomeAddressCity, contact.HomeAddressState, contact.HomeAddressCode, contact.HomeAddressCountry);
                    if (contact.OtherAddress.Length > 0)
                        vcard.Addresses.Add(DeliveryAddressType_enum.NotSpecified, string.Empty, string.Empty, contact.OtherAddressStreet, contact.OtherAddressCity, contact.OtherAddressState, contact.OtherAddressCode, contact.OtherAddressCountry);
                    //email
                    if (contact.Email1Address.Length > 0)
                        vcard.EmailAddresses.Add(EmailAddressType_enum.Preferred, contact.Email1Address);

                    // E-mail 1 is marked Preferred and the others Internet; Import ignores these
                    // types and fills its three slots in file order.
                    if (contact.Email2Address.Length > 0)
                        vcard.EmailAddresses.Add(EmailAddressType_enum.Internet, contact.Email2Address);

                    if (contact.Email3Address.Length > 0)
                        vcard.EmailAddresses.Add(EmailAddressType_enum.Internet, contact.Email3Address);

                    // Pictures of 12 bytes or fewer are not treated as images. If Image.FromStream
                    // rejects the bytes with ArgumentException, the card gets no photo and this
                    // in-memory item's Picture is cleared.
                    if (contact.Picture != null && contact.Picture.Length > 12)
                    {
                        using (MemoryStream memory = new MemoryStream(contact.Picture))
                        {
                            try
                            {
                                vcard.Photo = Image.FromStream(memory);
                            }
                            catch (ArgumentException)
                            {
                                contact.Picture = null;
                            }
                        }
                    }
                    
                    //去掉特殊字符
                    string fileTitle = contact.FileAs.ToString().Replace("\\", "_").Replace("/", "_").Replace(":", "_")
                        .Replace("*", "_").Replace("?", "_")
                        .Replace("\"", "_").Replace("<", "_").Replace(">", "_").Replace("|", "_");
                    // Import looks in this same subfolder and returns false when it does not
                    // exist.
                    string path = this.tmpFolder + "\\Contact\\";
                    if (!Directory.Exists(path))
                    {
                        Directory.CreateDirectory(path);
                    }
                    string filePath = path + fileTitle + ".vcf";
                    // A name that is already taken, including by a file left from an earlier
                    // export, gets a numbered suffix: if A.vcf exists the next is A(1).vcf, then
                    // A(2).vcf, so no file is overwritten.
                    int number = 1;
                    while (File.Exists(filePath))
                    {
                        filePath = tmpFolder + "\\Contact\\" + fileTitle + "(" + number.ToString() + ").vcf";
                        number++;
                    }
                    //创建v卡
                    vcard.ToFile(filePath);

                    //报告进度
                    args.Step += 1;
                    args.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ExportContact", "正在导出联络人...( {0}/{1} )"), args.Step, args.Total);
                    if (progressChanged != null)
                    {
                        progressChanged(this, args);
                    }
                    // Interrupt is checked after every contact, even with no handler attached.
                    // Files already written stay in the folder.
                    if (args.Interrupt)
                    {
                        return false;
                    }
                    Application.DoEvents();
                }
                return true;
            }
            return false;
        }

        public bool Import()
        {
            if (this.mobile != null && this.mobile.IsConnected)
            {
                List<ContactItem> contacts = new List<ContactItem>();
                
                string filepath = this.tmpFolder + "\\Contact";
                // Without the Contact folder written by Export there is nothing to read.
                if (!Directory.Exists(filepath))
                {
                    return false;
                }
                string[] files = Directory.GetFiles(filepath, "*.vcf");
                SyncProgressEventArgs args = new SyncProgressEventArgs(0, files.Length, string.Empty);
                foreach (string file in files)
                {
                    // All files are parsed and mapped before anything is written to the device. An
                    // exception on any file returns false at once, so a single unreadable card
                    // means no contact is added.
                    try
                    {
                        vCardTool vcard=new vCardTool();
                        vcard.Parse(file);

                        ContactItem contact = new ContactItem();

                        // FileAs is taken from FormattedName only when the card has a name.
                        if (vcard.Name != null)
                        {
                            contact.FirstName=vcard.Name.FirstName;
                            contact.LastName=vcard.Name.LastName;
                            contact.FileAs = vcard.FormattedName;
                        }

                        // DateTime.MinValue stands for no birthday. A present birthday is stored
                        // as yyyy-MM-dd text.
                        if (vcard.BirthDate != DateTime.MinValue)
                            contact.Birthday = vcard.BirthDate.ToString("yyyy-MM-dd");

                        if (vcard.EmailAddresses.Count > 0)
                        {
                            foreach (EmailAddress email in vcard.EmailAddresses)
                            {
                                // The addresses fill Email1, Email2 and Email3 in their order, as
                                // the export wrote them.
                                if (contact.Email1Address.Length == 0)
                                    contact.Email1Address = email.Email;
                                else if (contact.Email2Address.Length == 0)
                                    contact.Email2Address = email.Email;
                                else if (contact.Email3Address.Length == 0)
                                    contact.Email3Address = email.Email;
                            }
                        }

                        //电话号码
                        string tempPhone = GetPhone(vcard.PhoneNumbers, PhoneNumberType_enum.Home);//住宅号码
                        // GetPhone returns the first number whose type includes every requested
                        // flag, or an empty string. Spaces are removed before storing, for example
                        // 12 34 56 becomes 123456.
                        if (!string.IsNullOrEmpty(tempPhone))
                            contact.HomeTelephoneNumber=tempPhone.Replace(" ", "");
                        tempPhone = GetPhone(vcard.PhoneNumbers, PhoneNumberType_enum.Cellular);//移动电话
                        if (!string.IsNullOrEmpty(tempPhone))
                            contact.MobileTelephoneNumber=tempPhone.Replace(" ", "");
                        tempPhone = GetPhone(vcard.PhoneNumbers, PhoneNumberType_enum.Work);//工作电话
                        if (!string.IsNullOrEmpty(tempPhone))
                            contact.BusinessTelephoneNumber=tempPhone.Replace(" ","");

                        // The fax lookup needs both Fax and Work, so a number carrying only Work
                        // never fills BusinessFaxNumber.
                        tempPhone = GetPhone(vcard.PhoneNumbers, PhoneNumberType_enum.Fax | PhoneNumberType_enum.Work);//工作传真
                        if (!string.IsNullOrEmpty(tempPhone))
                            contact.BusinessFaxNumber = tempPhone.Replace(" ", "");

                        #region 其他号码
                        // Numbers typed exactly NotSpecified are placed only after the typed
                        // numbers above have claimed their fields, so they fill whatever slots
                        // remain free.
                        List<string> others = GetNoSpeciedPhone(vcard.PhoneNumbers);//其他号码
                        foreach (string phone in others)
                        {
                            SetContactOtherPhone(contact, phone);
                        }
                        #endregion

                        if (!string.IsNullOrEmpty(vcard.Category))
                            contact.Categories = vcard.Category;

                        if (vcard.WorkURL != null)
                            contact.WebPage = vcard.WorkURL;

                        if (vcard.Title != null)
                            contact.JobTitle = vcard.Title;

                        if (vcard.Organization != null)
                        {
                            // Reverses the export packing: Organization A;B;C gives company A,
                            // department B and office C. Parts that are missing leave their fields
                            // unchanged.
                            string[] temps = vcard.Organization.Split(';');
                            if (temps.Length >= 1)
                                contact.CompanyName=temps[0];
                            if (temps.Length >= 2)
                                contact.DepartMent=temps[1];
                            if (temps.Length >= 3)
                                contact.OfficeLocation=temps[2];
                        }

                        //住宅地址
                        DeliveryAddress homeAddress = GetAddress(vcard.Addresses, DeliveryAddressType_enum.Home);
                        // Locality maps to city and Region to state. GetAddress returns null when
                        // no address matches, which leaves these fields untouched.
                        if (homeAddress != null)
                        {
                            contact.HomeAddressCity=homeAddress.Locality;
                            contact.HomeAddressCountry=homeAddress.Country;
                            contact.HomeAddressStreet=homeAddress.Street;
                            contact.HomeAddressState=homeAddress.Region;
                            contact.HomeAddressCode=homeAddress.PostalCode;
                        }

                        //工作地址
                        DeliveryAddress workAddress = GetAddress(vcard.Addresses, DeliveryAddressType_enum.Work);
                        if (workAddress != null)
                        {
                            contact.BusinessAddressCity=workAddress.Locality;
                            contact.BusinessAddressCountry=workAddress.Country;
                            contact.BusinessAddressState=workAddress.Region;
                            contact.BusinessAddressStreet=workAddress.Street;
                            contact.BusinessAddressCode=workAddress.PostalCode;
                        }

                        DeliveryAddress otherAddress = GetAddress(vcard.Addresses, DeliveryAddressType_enum.NotSpecified);
                        if (otherAddress != null)
                        {
                            contact.OtherAddressCity=otherAddress.Locality;
                            contact.OtherAddressCountry=otherAddress.Country;
                            contact.OtherAddressState=otherAddress.Region;
                            contact.OtherAddressStreet=otherAddress.Street;
                            contact.OtherAddressCode=otherAddress.PostalCode;
                        }


                        if (vcard.NoteText != null)
                        {
                            // The note is put in front of BodyText, which may already hold entries
                            // added by SetContactOtherPhone. For example, note hi with BodyText
                            // holding only OtherPhone:123; gives hi OtherPhone:123;.
                            contact.BodyText=vcard.NoteText + contact.BodyText;
                        }
                        if (vcard.Photo != null)
                        {
                            using (MemoryStream memory = new MemoryStream())
                            {
                                // Photos are shrunk to fit 100x100 and stored as JPEG bytes. The
                                // thumbnail is disposed once its bytes have been copied out.
                                using (Image image = MakeThumbnail(vcard.Photo, 100, 100, false))
                                {
                                    image.Save(memory, ImageFormat.Jpeg);
                                    byte[] data = memory.ToArray();
                                    if (data.Length > 0)
                                        contact.Picture=data;
                                }
                            }
                        }
                        contacts.Add(contact);
                    }
                    catch
                    {
                        return false;
                    }
                    // Cancel stops the reading of further files. Contacts parsed so far are still
                    // written below, and the method then returns false.
                    if (args.Cancel)
                    {
                        break;
                    }
                }

                //设备添加联络人
                List<ContactItem> temp = new List<ContactItem>();
                // Contacts go to the device 50 at a time, and Step advances once per batch. For
                // example, 120 files give batches of 50, 50 and 20, with Step reaching 50, 100 and
                // 120.
                foreach (ContactItem contact in contacts)
                {
                    temp.Add(contact);
                    if (temp.Count >= 50)
                    {
                        Contact.Add(temp);

                        args.Step += 50;
                        args.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ImportContact", "正在写入联络人...( {0}/{1} )"), args.Step, args.Total);
                        if (progressChanged != null)
                        {
                            progressChanged(this, args);
                        }
                        // An interrupt after a batch returns false, but the batches already added
                        // stay on the device.
                        if (args.Interrupt)
                        {
                            return false;
                        }
                        Application.DoEvents();
                        temp.Clear();
                    }
                }
                // The remainder of fewer than 50 contacts is flushed here.
                if (temp.Count > 0)
                {
                    Contact.Add(temp);

                    args.Step += temp.Count;
                    args.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ImportContact", "正在写入联络人...( {0}/{1} )"), args.Step, args.Total);
                    if (progressChanged != null)
                    {
                        progressChanged(this, args);
                    }
                    if (args.Interrupt)
                    {
                        return false;
                    }
                    Application.DoEvents();
                    temp.Clear();
                }
                if (!args.Cancel)
                    return true;
            }
            return false;
        }
        #endregion

        #region 辅助方法
        /// <summary>
        /// 获取第一个
        /// </summary>
        private string GetPhone(PhoneNumberCollection phones,PhoneNumberType_enum type)
        {
            PhoneNumber find = GetPhoneEx(phones, type);
            if (find != null)
                return find.Number;
            return "";
        }

        /// <summary>
        /// 获取所有未指定的
        /// </summary>
        private List<string> GetNoSpeciedPhone(PhoneNumberCollection phones)
        {
            List<string> others = new List<string>();
            foreach (PhoneNumber number in phones)
            {
                // Only numbers whose type equals NotSpecified exactly are collected, with spaces
                // removed.
                if (number.NumberType == PhoneNumberType_enum.NotSpecified)
                {
                    string phone = number.Number;
                    phone = phone.Replace(" ", "");
                    others.Add(phone);
                }
            }
            return others;
        }

        /// <summary>
        /// 获取
        /// </summary>
        private PhoneNumber GetPhoneEx(PhoneNumberCollection phones, PhoneNumberType_enum types)
        {
            PhoneNumber find = null;
            foreach (PhoneNumber phone in phones)
            {
                // A phone matches when its type contains every flag in types; extra flags are
                // allowed, so a Cellular query also matches a number typed Cellular|Preferred. The
                // first match in collection order wins.
                if ((phone.NumberType & types) == types)
                {
                    find = phone;
                    break;
                }
            }
            return find;
        }

        /// <summary>
        /// 查找地址
        /// </summary>
        private DeliveryAddress GetAddress(DeliveryAddressCollection addresses, DeliveryAddressType_enum type)
        {
            // Among addresses that share any flag with type (or, for NotSpecified, have no flag),
            // the first Preferred one wins. Otherwise the last match is used, and null means none.
            DeliveryAddress find = null;
            foreach (DeliveryAddress address in addresses)
            {
                if ((address.AddressType & type) != 0 || address.AddressType == type)
                {
                    if ((address.AddressType & DeliveryAddressType_enum.Preferred) != 0)
                    {
                        find = address;
                        break;
                    }
                    find = address;
                }
            }
            return find;
        }



        /// <summary>
        /// 设置没有规则的电话号码
        /// </summary>
        private void SetContactOtherPhone(ContactItem contact, string phoneNumber)
        {
            //是否手机号码
            if (phoneNumber.Length == 11 && string.IsNullOrEmpty(contact.MobileTelephoneNumber))
            {
                // An 11-character number takes the mobile slot first if that slot is free. Any
                // other number fills home, business, mobile, car and radio in that order, and once
                // all are taken it is appended to BodyText. For example, a 7-digit number with
                // home set but business empty lands in BusinessTelephoneNumber.
                contact.MobileTelephoneNumber = phoneNumber;
            }
            else if (string.IsNullOrEmpty(contact.HomeTelephoneNumber))
            {
                contact.HomeTelephoneNumber = phoneNumber;
            }
            else if (string.IsNullOrEmpty(contact.BusinessTelephoneNumber))
            {
                contact.BusinessTelephoneNumber = phoneNumber;
            }
            else if (string.IsNullOrEmpty(contact.MobileTelephoneNumber))
            {
                contact.MobileTelephoneNumber = phoneNumber;
            }
            else if (string.IsNullOrEmpty(contact.CarTelephoneNumber))
            {
                contact.CarTelephoneNumber = phoneNumber;
            }
            else if (string.IsNullOrEmpty(contact.RadioTelephoneNumber))
            {
                contact.RadioTelephoneNumber = phoneNumber;
            }
            else
            {
                // Overflow numbers are kept as text, each as OtherPhone:number; preceded by a
                // space.
                contact.BodyText += " OtherPhone:" + phoneNumber + ";";
            }
        }

        /// <summary>
        /// Returns a new image for the caller to dispose, sized to fit width by height with the
        /// aspect ratio kept. Null input returns null.
        /// </summary>
        private Image MakeThumbnail(Image originalImage, int width, int height, bool fill)
        {
            fill = false;
            if (originalImage == null)
                return null;
            int towidth;
            int toheight;
            int x = 0;
            int y = 0;



            int preWidth = originalImage.Width;
            int preHeight = originalImage.Height;
            // Larger images shrink by whichever side overflows more. For example, 400x200 into
            // 100x100 compares 4 with 2, so the width becomes 100 and the height 200*100/400 = 50.
            if ((preWidth > width || preHeight > height))//宽度或高度大于设置的缩略图大小，要进行处理
            {
                if ((double)originalImage.Width / (double)width < (double)originalImage.Height / (double)height)
                {

                    toheight = height;
                    towidth = originalImage.Width * height / originalImage.Height;

                }
                else
                {
                    towidth = width;
                    toheight = originalImage.Height * width / originalImage.Width;
                }

            }
            else//图片的宽度与高度均小于设置的缩略图大小
            {
                // Images that already fit are enlarged so the longer side fills the box: 50x25
                // becomes 100x50, and a square becomes 100x100.
                towidth = width;
                toheight = height;
                if (preWidth > preHeight)
                {
                    toheight = (int)(height * ((double)preHeight / (double)preWidth));
                }
                else if (preWidth < preHeight)
                {
                    towidth = (int)(width * ((double)preWidth / (double)preHeight));
                }
            }


            //新建一个bmp图片
            Image bitmap = null;

            //新建一个画板
            Graphics g = null;
            if (fill)
            {
                bitmap = new Bitmap(width, height);
                g = System.Drawing.Graphics.FromImage(bitmap);
                g.Clear(System.Drawing.Color.Black);
                x = (width - towidth) / 2;
                y = (height - toheight) / 2;
            }
            else
            {
                // Without fill, the bitmap is exactly the computed size and starts transparent.
                bitmap = new Bitmap(towidth, toheight);
                g = System.Drawing.Graphics.FromImage(bitmap);
                g.Clear(System.Drawing.Color.Transparent);
            }
            //设置高质量插值法
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High;

            //设置高质量,低速度呈现平滑程度
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;

            //在指定位置并且按指定大小绘制原图片的指定部分



            if (fill)
            {
                g.DrawImage(originalImage, new Rectangle(x, y, towidth, toheight),
                    new Rectangle(0, 0, preWidth, preHeight),
                    GraphicsUnit.Pixel);
            }
            else
            {
                // The whole source image is drawn, scaled into the new bitmap with the
                // interpolation and smoothing settings above.
                g.DrawImage(originalImage, new Rectangle(0, 0, towidth, toheight),
                                new Rectangle(0, 0, preWidth, preHeight),
                                GraphicsUnit.Pixel);
            }

            return bitmap;
        }
        #endregion
    }
}
