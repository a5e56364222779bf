/*
 * Exports the SMS messages of a connected device into a DataTable that is serialized to a data
 * file, and imports that file back onto the device. Export walks every top-level folder and its
 * subfolders recursively, adding one row per recipient address. Import reads the rows, splits them
 * by the outbox flag bit, and writes each group to the sent or the inbox folder through its own
 * ByteWriter batch. Both directions report through SyncProgress using one shared
 * SyncProgressEventArgs, whose Interrupt and Cancel flags can stop the run. Import returns false
 * until an Export has created the file.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;


namespace MobileSyncGuide
{
    /// <summary>
    /// 短信同步，与手机进行短信同步
    /// 使用了WMDevice中的一个类
    /// </summary>
    public class SMSSync : SyncInterface
    {
        /// <summary>
        /// Device handle; Export and Import both return false at once unless it is non-null and
        /// IsConnected.
        /// </summary>
        private WindowsMobile.Device mobile;

        /// <summary>
        /// After the constructor runs this holds the full path of the data file, not a folder;
        /// Export writes it and Import reads it.
        /// </summary>
        private string tmpFolder = string.Empty;

        public SMSSync(WindowsMobile.Device mobile, string tmpFolder)
        {
            this.mobile = mobile;
            // For example a tmpFolder of "C:\Temp" gives "C:\Temp\sms.dat".
            this.tmpFolder = System.IO.Path.Combine(tmpFolder, "sms.dat");
        }

        /// <summary>
        /// Backing delegate for SyncProgress; Combine and Remove allow several handlers, and it is
        /// null when none is attached, which is why every raise is null-checked.
        /// </summary>
        private event EventHandler<SyncProgressEventArgs> m_SyncProgress;
        /// <summary>
        /// event SyncProgress
        /// </summary>
        public event EventHandler<SyncProgressEventArgs> SyncProgress
        {
            add
            {
                this.m_SyncProgress = (EventHandler<SyncProgressEventArgs>)Delegate.Combine(this.m_SyncProgress, value);
            }
            remove
            {
                this.m_SyncProgress = (EventHandler<SyncProgressEventArgs>)Delegate.Remove(this.m_SyncProgress, value);
            }
        }

        private event EventHandler<SyncCompletedEventArgs> m_SyncCompleted;
        /// <summary>
        /// event SyncCompleted
        /// </summary>
        public event EventHandler<SyncCompletedEventArgs> SyncCompleted
        {
            add
            {
                this.m_SyncCompleted = (EventHandler<SyncCompletedEventArgs>)Delegate.Combine(this.m_SyncCompleted, value);
            }
            remove
            {
                this.m_SyncCompleted = (EventHandler<SyncCompletedEventArgs>)Delegate.Remove(this.m_SyncCompleted, value);
            }
        }

        /// <summary>
        /// 导出短信
        /// </summary>
        public bool Export()
        {
            if (mobile != null && mobile.IsConnected)
            {
                WindowsMobile.SMS sms = new WindowsMobile.SMS();
                if (sms != null)
                {
                    // WriteSMSInfo fills columns by index 0 to 4, so the first five columns must
                    // keep this order; Import reads them by name.
                    DataTable dt = new DataTable("SMSRecord");
                    dt.Columns.Add("rowid", Type.GetType("System.Int32"));
                    dt.Columns.Add("phonenumber", Type.GetType("System.String"));
                    dt.Columns.Add("date", Type.GetType("System.DateTime"));
                    dt.Columns.Add("text", Type.GetType("System.String"));
                    dt.Columns.Add("flags", Type.GetType("System.Int32"));
                    dt.Columns.Add("contactid", Type.GetType("System.Int32"));
                    dt.Columns.Add("contactname", Type.GetType("System.String"));
                    // Total counts top-level folders only, so one step covers a folder with all
                    // its subfolders; three top-level folders report 1/3, 2/3, 3/3.
                    SyncProgressEventArgs progress = new SyncProgressEventArgs(0, sms.SMSFolderList.Count, string.Empty);
                    foreach (WindowsMobile.SMSFolderItem ParentFolder in sms.SMSFolderList)
                    {
                        WriteSMSInfo(ParentFolder, dt);
                        if (ParentFolder.SubFolderList.Count > 0)
                        {
                            WriteSubFolderInfo(ParentFolder, dt);
                        }
                        progress.Step++;
                        progress.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ExportSMS", "正在导出短信...( {0}/{1} )"), progress.Step, progress.Total);
                        if (m_SyncProgress != null)
                        {
                            m_SyncProgress(this, progress);
                        }
                        // Returning here skips serialization, so an existing data file is left as
                        // it was.
                        if (progress.Interrupt)
                        {
                            return false;
                        }
                        // Pumps pending window messages between folders so the UI stays responsive
                        // while the export runs on the calling thread.
                        System.Windows.Forms.Application.DoEvents();
                    }
                    // Cancel is only checked once all folders are read; when it is set the table
                    // is discarded and the method returns false.
                    if (!progress.Cancel)
                    {
                        bool ret = Common.Serialize<DataTable>(tmpFolder, dt);
                        if (ret)
                            return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// 导入短信
        /// </summary>
        public bool Import()
        {
            if (mobile != null && mobile.IsConnected)
            {
                if (!System.IO.File.Exists(tmpFolder))
                {
                    return false;
                }
                DataTable dt = Common.Deserialize<DataTable>(tmpFolder);
                SyncProgressEventArgs progress = new SyncProgressEventArgs(0, 0, string.Empty);
                List<WindowsMobile.SMSItem> list1 = new List<WindowsMobile.SMSItem>();
                List<WindowsMobile.SMSItem> list2 = new List<WindowsMobile.SMSItem>();
                // Each row becomes its own SMSItem, so a message exported once per recipient is
                // written once per recipient.
                foreach (DataRow dr in dt.Rows)
                {
                    WindowsMobile.SMSItem sms = new WindowsMobile.SMSItem();
                    // Mirrors BitConverter.ToInt32 in WriteSMSInfo, which kept only the first four
                    // bytes of ID, so only those four bytes come back.
                    sms.ID = BitConverter.GetBytes(Convert.ToInt32(dr["rowid"]));
                    sms.SenderMailAddress = Convert.ToString(dr["phonenumber"]);
                    sms.DateTime = Convert.ToDateTime(dr["date"]);
                    sms.MessageBody = Convert.ToString(dr["text"]);
                    sms.Flags = Convert.ToInt32(dr["flags"]);
                    int intFlags = Convert.ToInt32(dr["flags"]);
                    // A row counts as sent only when every bit of the outbox mask is set in flags;
                    // all others go to the inbox batch.
                    if ((intFlags & (int)WindowsMobile.SMSItemMask.Flags_MASK_OUTBOX) == (int)WindowsMobile.SMSItemMask.Flags_MASK_OUTBOX)
                    {
                        list1.Add(sms);
                    }
                    else
                    {
                        list2.Add(sms);
                    }
                    // On Cancel the remaining rows are skipped, but the lists built so far are
                    // still written below, and the method then returns false.
                    if (progress.Cancel)
                    {
                        break;
                    }
                }
                // Step runs across both loops, so 2 sent and 5 received messages report 1/7
                // through 7/7.
                progress.Total = list1.Count + list2.Count;
                //sms本机发送写入
                WindowsMobile.ByteWriter byteWriter1 = new WindowsMobile.ByteWriter();
                // Each batch follows the same order on a fresh ByteWriter: Create_Folder for the
                // target folder, Create_Add per message, then Create_Send.
                WindowsMobile.SMS.Create_Folder(WindowsMobile.SMSFolderMask.SMS_FOLDER_SENT, LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.Send", "已发送邮件箱"), ref byteWriter1);
                // Interrupt is not checked in this loop, so the sent batch is submitted in full
                // before the inbox loop starts checking it.
                foreach (WindowsMobile.SMSItem sms in list1)
                {
                    WindowsMobile.SMS.Create_Add(sms, ref byteWriter1);
                    progress.Step++;
                    progress.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ImportSMS", "正在写入短信...{0}/{1}"), progress.Step, progress.Total);
                    if (m_SyncProgress != null)
                    {
                        m_SyncProgress(this, progress);
                    }
                    System.Windows.Forms.Application.DoEvents();
                }
                WindowsMobile.SMS.Create_Send(ref byteWriter1);

                //sms本机接收到短信
                WindowsMobile.ByteWriter byteWriter2 = new WindowsMobile.ByteWriter();
                WindowsMobile.SMS.Create_Folder(WindowsMobile.SMSFolderMask.SMS_FOLDER_INBOX, LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.Receive", "收件箱"), ref byteWriter2);
                foreach (WindowsMobile.SMSItem sms in list2)
                {
                    WindowsMobile.SMS.Create_Add(sms, ref byteWriter2);
                    progress.Step++;
                    progress.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ImportSMS", "正在写入短信...{0}/{1}"), progress.Step, progress.Total);
                    if (m_SyncProgress != null)
                    {
                        m_SyncProgress(this, progress);
                    }
                    // Returning here skips Create_Send for byteWriter2, so inbox messages added so
                    // far are not submitted, while the sent batch already was.
                    if (progress.Interrupt)
                    {
                        return false;
                    }
                    System.Windows.Forms.Application.DoEvents();
                }
                WindowsMobile.SMS.Create_Send(ref byteWriter2);

                if (!progress.Cancel)
                {
                    return true;
                }
            }
            return false;
        }


        /// <summary>
        /// 写入短信信息
        /// </summary>
        /// <param name="ParentFolder"></param>
        /// <param name="dt"></param>
        private void WriteSMSInfo(WindowsMobile.SMSFolderItem ParentFolder, DataTable dt)
        {
            DataRow dr;
            foreach (WindowsMobile.SMSItem sms in ParentFolder.SMSList)
            {
                // One row per recipient address: a message with two addresses yields two rows
                // sharing one rowid, and one with no addresses yields none.
                foreach (string s in sms.PhoneAddress)
                {
                    dr = dt.NewRow();
                    // Reads the first four bytes of ID as an Int32 in the machine's byte order.
                    dr[0] = BitConverter.ToInt32(sms.ID, 0);
                    dr[1] = s;
                    dr[2] = sms.DateTime;
                    dr[3] = sms.MessageBody;
                    dr[4] = sms.Flags;
                    dt.Rows.Add(dr);
                }
            }
        }

        /// <summary>
        /// 写入子目录短信
        /// </summary>
        /// <param name="ParentFolder"></param>
        /// <param name="dtSMS"></param>
        private void WriteSubFolderInfo(WindowsMobile.SMSFolderItem ParentFolder, DataTable dtSMS)
        {
            // Depth-first: each subfolder's own messages are added before its children's, and
            // siblings follow list order.
            foreach (WindowsMobile.SMSFolderItem SubFolder in ParentFolder.SubFolderList)
            {
                WriteSMSInfo(SubFolder, dtSMS);
                if (SubFolder.SubFolderList.Count > 0)
                {
                    WriteSubFolderInfo(SubFolder, dtSMS);
                }
            }
        }
    }
}
