/*
 * Keeps one shared, lazily filled copy of the phone's contacts and their category names. The first
 * read of Contacts or Categories calls Load, which fetches only when the agent is running. Clear
 * is hooked to the device's Connected and Disconnect events and drops both lists, so the next read
 * fetches again. One lock guards all access to the lists and also the creation of the single
 * instance.
 */
using System;
using System.Collections.Generic;
using WindowsMobile;

namespace WindowsComputer
{
    /// <summary>
    /// 手机联系人在电脑上的缓存：第一次使用时从手机读取，手机连上或断开时、电脑往手机写入联系人后清空，下次使用时重新读取。
    /// </summary>
    public class ContactCache
    {
        private static ContactCache instance;
        private static readonly object sync = new object();
        /// <summary>
        /// Null means not loaded yet. Load sets contacts and categories together, and Clear resets
        /// them together.
        /// </summary>
        private SortedList<int, ContactItem> contacts;
        private List<string> categories;

        private ContactCache()
        {
            // Nothing here detaches these handlers, so they stay attached for as long as the
            // instance exists.
            Device.Instance.Connected += new ActiveHandler(this.Clear);
            Device.Instance.Disconnect += new InactiveHandler(this.Clear);
        }

        /// <summary>
        /// 类的唯一实例
        /// </summary>
        public static ContactCache Instance
        {
            get
            {
                lock (sync)
                {
                    if (instance == null)
                    {
                        instance = new ContactCache();
                    }
                    return instance;
                }
            }
        }

        /// <summary>
        /// 手机上的全部联系人，按在手机上的顺序从 1 起编号；手机或手机代理不在时为空
        /// </summary>
        public SortedList<int, ContactItem> Contacts
        {
            get
            {
                lock (sync)
                {
                    Load();
                    // When the agent is not running, Load leaves contacts null, so a new empty
                    // list is returned and nothing is cached. Otherwise the cached list object
                    // itself is returned.
                    return contacts ?? new SortedList<int, ContactItem>();
                }
            }
        }

        /// <summary>
        /// 联系人用到的全部类别（不分大小写去重，按名称排序）
        /// </summary>
        public List<string> Categories
        {
            get
            {
                lock (sync)
                {
                    Load();
                    return categories ?? new List<string>();
                }
            }
        }

        /// <summary>
        /// 有这个电话号码的联系人（号码按 SMS.GeneralNumber 比较，比较联系人的每个电话号码）；没有时返回 null
        /// </summary>
        public ContactItem GetItemByAddress(string address)
        {
            // Numbers are normalised first, and an address that normalises to an empty string
            // matches nothing.
            string number = SMS.GeneralNumber(address);
            if (number.Length == 0)
            {
                return null;
            }
            // Contacts releases the lock before the loop starts, so the loop runs over the list
            // held at that moment.
            foreach (ContactItem item in Contacts.Values)
            {
                // Every PIMPR_CONTACT field id is tried, not only phone fields. The first contact
                // in numbering order with any matching field is returned.
                foreach (PIMPR_CONTACT id in Enum.GetValues(typeof(PIMPR_CONTACT)))
                {
                    if (SMS.GeneralNumber(item.GetItem(id)) == number)
                    {
                        return item;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// 还没有读取时从手机读取；手机代理没有运行时不读取，下次再试
        /// </summary>
        private void Load()
        {
            // Load is called only while Contacts or Categories holds the lock.
            if (contacts != null || !Agent.IsCorrect)
            {
                return;
            }
            SortedList<int, ContactItem> list = new SortedList<int, ContactItem>();
            List<string> names = new List<string>();
            foreach (ContactItem item in Contact.GetContact())
            {
                // Keys run 1, 2, 3… in the order GetContact yields the contacts.
                list.Add(list.Count + 1, item);
                // Categories may be separated by commas or semicolons. For example, "Work;
                // work,Family" yields "Work" and "Family", because "work" is a duplicate when case
                // is ignored.
                foreach (string part in item.Categories.Split(new char[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string name = part.Trim();
                    if (name.Length > 0 && !names.Exists(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase)))
                    {
                        names.Add(name);
                    }
                }
            }
            names.Sort(StringComparer.OrdinalIgnoreCase);
            // Both fields are assigned only after the whole read finishes, so an exception during
            // reading leaves the cache unloaded.
            contacts = list;
            categories = names;
        }

        /// <summary>
        /// 清空缓存，下次使用时从手机重新读取
        /// </summary>
        public void Clear()
        {
            lock (sync)
            {
                contacts = null;
                categories = null;
            }
        }
    }
}
