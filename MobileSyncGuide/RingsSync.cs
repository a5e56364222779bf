/*
 * Implements the SyncInterface contract for ring tones without any transfer: Export and Import
 * both return false and never touch a device. The SyncProgress and SyncCompleted events store
 * their handlers in delegate fields through custom add and remove accessors built on
 * Delegate.Combine and Delegate.Remove, the same pattern the other sync classes use.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WindowsMobile;

namespace MobileSyncGuide
{
    public class RingsSync:SyncInterface
    {
        #region 事件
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

        public bool Export()
        {
            return false;
        }

        public bool Import()
        {
            return false;
        }

        #endregion
    }
}
