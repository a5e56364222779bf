/*
 * Declares the export and import contract that sync classes such as NoteSync implement, with
 * progress and completion events. Also declares the type enums for phone, e-mail and postal
 * entries.
 */
using System;

namespace MobileSyncGuide
{
    public interface SyncInterface
    {
        event EventHandler<SyncProgressEventArgs> SyncProgress;
        event EventHandler<SyncCompletedEventArgs> SyncCompleted;

        bool Export();
        bool Import();
    }

    [Serializable]
    public enum PhoneNumberType_enum
    {
        /// <summary>
        /// Each nonzero value is a single bit, so several types can be combined with bitwise OR;
        /// for example Home | Voice is 0x12.
        /// </summary>
        NotSpecified = 0x00,
        Preferred = 0x01,
        Home = 0x02,
        Msg = 0x04,
        Work = 0x08,
        Voice = 0x10,
        Fax = 0x20,
        Cellular = 0x40,
        Video = 0x80,
        Pager = 0x100,
        BBS = 0x200,
        Modem = 0x400,
        Car = 0x800,
        ISDN = 0x1000,
        PCS = 0x2000
    }
    [Serializable]
    public enum EmailAddressType_enum
    {
        NotSpecified = 0x00,
        Preferred = 0x01,
        Internet = 0x02,//INTERNET //email字段就是internet
        X400 = 0x04
    }

    [Serializable]
    public enum DeliveryAddressType_enum
    {
        NotSpecified = 0x00,
        Preferred = 0x01,
        Domestic = 0x02,
        Ineternational = 0x04,
        Postal = 0x08,
        Parcel = 0x10,
        Home = 0x20,
        Work = 0x40,
    }
}
