/*
 * Keeps a list of EmailAddress wrappers matched to the EMAIL items held by an owning vCardTool.
 * The constructor parses every EMAIL item the owner already has. Add, Remove and Clear each change
 * both the owner's item list and this list, so the two stay matched. Enumeration, Count and the
 * indexer only read the list.
 */
using System;
using System.Collections.Generic;
using WindowsMobile;

namespace MobileSyncGuide
{
    [Serializable]
    public class EmailAddressCollection : System.Collections.IEnumerable
    {
        private vCardTool m_pOwner;
        private List<EmailAddress> m_pCollection;
        internal EmailAddressCollection(vCardTool owner)
        {
            m_pOwner = owner;
            m_pCollection = new List<EmailAddress>();

            var emails = owner.Items.Get("EMAIL");
            foreach (Item email in emails)
            {
                m_pCollection.Add(EmailAddress.Parse(email));
            }
        }

        public EmailAddress Add(EmailAddressType_enum type, string email)
        {
            Item tmpLet = m_pOwner.Items.Add("EMAIL",EmailAddress.EmailTypeToString(type), email);
            EmailAddress addr = new EmailAddress(tmpLet, type, email);
            m_pCollection.Add(addr);
            return addr;
        }

        public void Remove(EmailAddress item)
        {
            // The owner's item is removed through the wrapper's Item, the same object Add stored,
            // so both sides drop the same entry.
            m_pOwner.Items.Remove(item.Item);
            m_pCollection.Remove(item);
        }

        public void Clear()
        {
            foreach (EmailAddress addr in m_pCollection)
                m_pOwner.Items.Remove(addr.Item);

            m_pCollection.Clear();
        }

        public System.Collections.IEnumerator GetEnumerator()
        {
            return m_pCollection.GetEnumerator();
        }

        public int Count { get { return m_pCollection.Count; } }
        public EmailAddress this[int index] { get { return m_pCollection[index]; } }


    }

}
