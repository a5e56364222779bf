/*
 * Copies SMS messages between a connected device and a DataTable file named sms.dat inside the
 * given folder. Export walks each top-level SMS folder and, recursively, its subfolders, writing
 * one row per message recipient, then serializes the table. Import deserializes the file, groups
 * rows into folders keyed by lower-cased path, and replays them to the device through
 * SMS.Create_Folder, Create_Add and Create_Send in batches of 25 per ByteWriter. Progress is
 * reported per top-level folder on export and per sent batch on import, and handlers stop work
 * through Interrupt or Cancel.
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
    /// <summary>
    /// Sync SMS when doing synchronization
    /// </summary>
    public class SMSSync:SyncInterface 
    {
        /// <summary>
        /// mobile that connecting with PC
        /// </summary>
        private Device mobile = null;

        /// <summary>
        /// Temp file for storing SMS info
        /// </summary>
        private string tmpFolder = string.Empty;

        /// <summary>
        /// Handler for Progress of synching
        /// </summary>
        public event EventHandler<SyncProgressEventArgs> SyncProgress;
        /// <summary>
        /// Handler for Completion of synching
        /// </summary>
        public event EventHandler<SyncCompletedEventArgs> SyncCompleted;

        /// <summary>
        /// Initializes a new instance of the <see cref="SMSSync"/> class.
        /// </summary>
        /// <param name="mobile">The mobile.</param>
        /// <param name="tmpFolder">The tmp folder.</param>
        public SMSSync(Device mobile, string tmpFolder)
        {
            this.mobile = mobile;
            // The field holds the full file path; Export writes and Import reads this same file,
            // so both need the same folder argument.
            this.tmpFolder = Path.Combine(tmpFolder, "sms.dat");
        }

        /// <summary>
        /// Export the sms info from mobile when backing up and save it as a file on PC
        /// </summary>
        public bool Export()
        {
            if (this.mobile != null && this.mobile.IsConnected)
            {
                SMS sms = new SMS();

                if (sms != null)
                {
                    // Import reads rowid, phonenumber, date, text, flags, folderid and
                    // folderfullpath from these columns; contactname is written but not read back.
                    DataTable dtNoteInfo = new DataTable("SMSRecord");
                    
                    dtNoteInfo.Columns.Add("rowid", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("phonenumber", Type.GetType("System.String"));
                    dtNoteInfo.Columns.Add("date", Type.GetType("System.DateTime"));
                    dtNoteInfo.Columns.Add("text", Type.GetType("System.String"));
                    dtNoteInfo.Columns.Add("flags", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("contactid", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("contactname", Type.GetType("System.String"));
                    dtNoteInfo.Columns.Add("folderid", Type.GetType("System.Int32"));
                    dtNoteInfo.Columns.Add("folderfullpath", Type.GetType("System.String"));
                   
                    // Total counts only top-level folders, so Step advances once per top-level
                    // folder even when its subfolders hold most of the messages.
                    SyncProgressEventArgs SyncStatus = new SyncProgressEventArgs(0, sms.SMSFolderList.Count, string.Empty);

                    foreach (SMSFolderItem folder in sms.SMSFolderList)
                    {
                        // A folder's own messages are written before its subfolders, and the
                        // recursion keeps that depth-first order throughout the table.
                        WriteSMSInfo(folder, dtNoteInfo);
                        if (folder.SubFolderList.Count > 0)
                        {
                            WriteSubFolderInfo(folder, dtNoteInfo);
                        }

                        SyncStatus.Step++;
                        SyncStatus.Text = string.Format(selmevio.ndWin32.Resource.GetInstance().GetString("MobileSyncGuide.Text.ExportSMS"), SyncStatus.Step, SyncStatus.Total);
                        if (this.SyncProgress != null)
                        {
                            this.SyncProgress.Invoke(this, SyncStatus);
                        }
                        // Interrupt is read right after the handlers run, so a handler can stop
                        // the export before the file is written.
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

        /// <summary>
        /// Imports this instance.
        /// </summary>
        public bool Import()
        {
            if (mobile != null && mobile.IsConnected)
            {
                if (!File.Exists(this.tmpFolder))
                    return false;

                DataTable dt = Common.Deserialize<DataTable>(this.tmpFolder);
                // Total starts at 0 and is filled in once all rows have been grouped and counted.
                SyncProgressEventArgs SyncStatus = new SyncProgressEventArgs(0, 0, string.Empty);

                // Folder
                SortedList<string, SMSFolderItem> dictSMSForlder = new SortedList<string, SMSFolderItem>();

                // To create a full Folder data with SMS
                foreach (DataRow row in dt.Rows)
                {
                    SMSItem smsItemDetail = new SMSItem();
                    // rowid carries the message ID back: Export turned the first four ID bytes
                    // into an Int32, and GetBytes turns that value back into four bytes.
                    smsItemDetail.ID = BitConverter.GetBytes(Convert.ToInt32(row["rowid"]));
                    // Each exported recipient row becomes its own message here, with the stored
                    // number placed in the sender address.
                    smsItemDetail.SenderMailAddress = Convert.ToString(row["phonenumber"]);
                    smsItemDetail.DateTime = Convert.ToDateTime(row["date"]);
                    smsItemDetail.MessageBody = Convert.ToString(row["text"]);
                    smsItemDetail.Flags = Convert.ToInt32(row["flags"]);
                    smsItemDetail.FolderInfos.Mask = (SMSFolderMask)Convert.ToInt32(row["folderid"]);
                    // Lower-casing makes paths that differ only in case share one folder, and the
                    // mask kept for a folder is the one from the first row seen with that path.
                    smsItemDetail.FolderInfos.Path = Convert.ToString(row["folderfullpath"]).ToLower();

                    if (!dictSMSForlder.ContainsKey(smsItemDetail.FolderInfos.Path))
                    {
                        SMSFolderItem FolderInfo = new SMSFolderItem();
                        FolderInfo.Mask = smsItemDetail.FolderInfos.Mask;
                        FolderInfo.Path = smsItemDetail.FolderInfos.Path;
                        dictSMSForlder.Add(smsItemDetail.FolderInfos.Path, FolderInfo);
                    }
                    dictSMSForlder[smsItemDetail.FolderInfos.Path].SMSList.Add(smsItemDetail);
                }

                // An exception from any device call ends the import with false; batches already
                // sent are not undone.
                try
                {
                    int iTotal = 0;
                    int iTotalStep = 25;

                    // Cacu the total count
                    foreach (KeyValuePair<string, SMSFolderItem> TmpSMSForlder in dictSMSForlder)
                    {
                        if (SyncStatus.Cancel) return false;

                        iTotal = iTotal + TmpSMSForlder.Value.SMSList.Count;
                    }

                    SyncStatus.Total = iTotal;

                    // create the sms item into the mobile
                    foreach (KeyValuePair<string, SMSFolderItem> TmpSMSForlder in dictSMSForlder)
                    {
                        // Cancel here
                        if (SyncStatus.Cancel) return false;

                        // Create the folder
                        ByteWriter smsFolderwriter = new ByteWriter();
                        // Each writer starts with a folder command so every batch sent afterwards
                        // targets this folder.
                        SMS.Create_Folder(TmpSMSForlder.Value.Mask, TmpSMSForlder.Value.Path, ref smsFolderwriter);

                        int iCount = 0; // flag to create send the write command

                        foreach (SMSItem smsItem in TmpSMSForlder.Value.SMSList)
                        {
                            // Cancel here
                            if (SyncStatus.Cancel) return false;

                            // Add it
                            SMS.Create_Add(smsItem, ref smsFolderwriter);
                            iCount++;

                            // With 60 messages in a folder, batches go out after the 25th and 50th
                            // adds, each moving Step by 25, and the send below carries the last
                            // 10, bringing Step to 60.
                            if ((iCount % iTotalStep) == 0)
                            {
                                // Send it
                                SMS.Create_Send(ref smsFolderwriter);
                                // reset the  iCount
                                iCount = 0;

                                SyncStatus.Step = SyncStatus.Step + iTotalStep;
                                SyncStatus.Text = String.Format(selmevio.ndWin32.Resource.GetInstance().GetString("MobileSyncGuide.Text.ImportSMS"), SyncStatus.Step, SyncStatus.Total);

                                if (this.SyncProgress != null)
                                {
                                    this.SyncProgress.Invoke(this, SyncStatus);
                                }

                                if (SyncStatus.Interrupt)
                                    return false;

                                Application.DoEvents();

                                // renew the SMSWriter
                                smsFolderwriter = new ByteWriter();
                                // A sent writer is replaced by a new one primed with the same
                                // folder command, so later adds are not appended to data already
                                // sent.
                                SMS.Create_Folder(TmpSMSForlder.Value.Mask, TmpSMSForlder.Value.Path, ref smsFolderwriter);
                            }
                        }

                        // The remaining batch is sent here, which is a folder-only command when
                        // the folder is empty or its count was a multiple of 25; Step then grows
                        // by the leftover count.
                        if (TmpSMSForlder.Value.SMSList.Count == 0 || iCount >= 0)
                        {
                            // Send the rest of sms
                            SMS.Create_Send(ref smsFolderwriter);

                            SyncStatus.Step = SyncStatus.Step + iCount;
                            SyncStatus.Text = String.Format(selmevio.ndWin32.Resource.GetInstance().GetString("MobileSyncGuide.Text.ImportSMS"), SyncStatus.Step, SyncStatus.Total);

                            if (this.SyncProgress != null)
                            {
                                this.SyncProgress.Invoke(this, SyncStatus);
                            }

                            if (SyncStatus.Interrupt)
                                return false;

                            Application.DoEvents();
                        }
                    }
                }
                catch
                {
                    return false;
                }


                // True is returned only when no handler set Cancel during the replay.
                if (!SyncStatus.Cancel)
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Write the sms records into the data table
        /// </summary>
        /// <param name="ParentFolder">The parent folder.</param>
        /// <param name="dt">The dt.</param>
        private void WriteSMSInfo(SMSFolderItem ParentFolder, DataTable dt)
        {
            foreach (SMSItem si in ParentFolder.SMSList)
            {
                // A message to two numbers yields two rows sharing rowid, date and text, each
                // taking the i-th name from PhoneName split on semicolons, so PhoneName needs at
                // least as many parts as PhoneAddress or the index throws.
                for (int i = 0; i < si.PhoneAddress.Count; i++)
                {
                    DataRow row = dt.NewRow();

                    row["rowid"] = BitConverter.ToInt32(si.ID, 0);
                    row["phonenumber"] = si.PhoneAddress[i];
                    row["contactname"] = si.PhoneName.Split(';')[i];
                    row["date"] = si.DateTime;
                    row["text"] = si.MessageBody;
                    row["flags"] = si.Flags;
                    row["folderid"] = Convert.ToInt32(si.FolderInfos.Mask);
                    row["folderfullpath"] = si.FolderInfos.Path;

                    dt.Rows.Add(row);
                }
            }
        }

        /// <summary>
        /// Write the sms subfolder record
        /// </summary>
        /// <param name="ParentFolder">The parent folder.</param>
        /// <param name="dtSMS">The dt SMS.</param>
        private void WriteSubFolderInfo(SMSFolderItem ParentFolder, DataTable dtSMS)
        {
            // Each subfolder's own messages are added before its children's, all into the same
            // table, recursing as deep as the folder tree goes.
            foreach (SMSFolderItem fi in ParentFolder.SubFolderList)
            {
                WriteSMSInfo(fi, dtSMS);

                if (fi.SubFolderList.Count > 0)
                {
                    WriteSubFolderInfo(fi, dtSMS);
                }
            }
        }

    }
}
