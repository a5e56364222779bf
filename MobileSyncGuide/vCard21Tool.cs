/*
 * Converts a vCard 2.1 file into a ContactItem. IsvCard21File checks the version line.
 * ParseToContactPerson loads the file's nodes through vCard.loadFileReplaceStruct and maps each
 * known property onto contact fields. GetPhoneNumber and GetAddress pick entries by their type
 * parameters, which Str1IsContainStr2 compares. A later node of the same kind overwrites the
 * fields an earlier one set.
 */
using System;
using System.Text;
using System.IO;
using WindowsMobile;

namespace MobileSyncGuide
{
    [Serializable]
    public class vCard21Tool
    {

        /// <summary>
        /// Reads only the first two lines and requires the second to be exactly "VERSION:2.1" after
        /// trimming. A missing file, a file with fewer than two lines or any read error gives
        /// false.
        /// </summary>
        public static bool IsvCard21File(string filePath)
        {
            bool _isvCard21 = false;
            try
            {
                using (System.IO.StreamReader sr = new System.IO.StreamReader(filePath, Encoding.Default))
                {
                    string Begin = sr.ReadLine();
                    string version = sr.ReadLine(); // Currently support only vCard 2.1
                    if (version.Trim() == "VERSION:2.1")
                        _isvCard21 = true;
                }
            }
            catch { ;}
            return _isvCard21;
        }

        /// <summary>
        /// Known issues: currently supports only vCard 2.1. WM - Store as - vCard 2.1.
        /// </summary>
        public static ContactItem ParseToContactPerson(string filePath)
        {
            // The load result is not checked, so a missing file leaves the list empty and an empty
            // ContactItem is returned. Any exception while mapping returns null instead.
            ContactItem cp = new ContactItem();
            try
            {
                vCard vcard = new vCard();
                vcard.loadFileReplaceStruct(filePath);
                for (int i = 0; i < vcard.alVcard.Count; i++)
                {
                    VNode node = (VNode)vcard.alVcard[i];
                    // Names are trimmed and upper-cased, so "tel" and "TEL" map alike.
                    string name = node.NodeName.Trim().ToUpper();
                    switch (name)
                    {
                        // N holds the family name first and the given name second. For example,
                        // "A;B;;;" sets LastName "A" and FirstName "B"; further components are
                        // ignored.
                        case "N":
                            string[] strs;
                            strs = node.NodeValue.Split(';');
                            if (strs.Length > 0)
                                cp.LastName = strs[0];
                            if (strs.Length > 1)
                                cp.FirstName = strs[1];
                            break;
                        case "NICKNAME":
                            cp.NickName = node.NodeValue;
                            break;
                        case "ORG":
                            // ORG splits into company and first unit; for example, "Co;Sales"
                            // gives CompanyName "Co" and DepartMent "Sales".
                            String[] orgs = node.NodeValue.Split(';');
                            if (orgs.Length > 0)
                                cp.CompanyName = orgs[0];
                            if (orgs.Length > 1)
                                cp.DepartMent = orgs[1];
                            break;
                        case "TITLE":
                            cp.JobTitle = node.NodeValue;
                            break;
                        case "NOTE":
                            cp.BodyText = node.NodeValue;
                            break;
                        case "BDAY":
                            String Birthday1;
                            // For example, "1990-05-17T00:00:00Z" becomes "1990-05-17 00:00:00"
                            // and is stored as "1990-05-17". If general parsing fails, six or
                            // eight digits are tried as yyMMdd or yyyyMMdd and stored with the
                            // default DateTime.ToString format. Any other failure leaves Birthday
                            // unset.
                            Birthday1 = node.NodeValue.Replace("Z", string.Empty);
                            Birthday1 = Birthday1.Replace("T", " ");
                            try
                            {
                                cp.Birthday = DateTime.Parse(Birthday1).ToString("yyyy-MM-dd");
                            }
                            catch
                            {
                                try
                                {
                                    if (Birthday1.Length == 6)
                                    {
                                        cp.Birthday = DateTime.ParseExact(Birthday1, "yyMMdd", null).ToString();
                                    }
                                    else if (Birthday1.Length == 8)
                                    {
                                        cp.Birthday = DateTime.ParseExact(Birthday1, "yyyyMMdd", null).ToString();
                                    }
                                }
                                catch { ;}
                            }
                            break;
                        case "TEL":
                            // Each TEL line sets only the numbers it matches, so a later TEL line
                            // keeps numbers set by an earlier one.
                            string tel = GetPhoneNumber(ref node, new string[] { "CELL" });
                            if (tel.Length > 0) cp.MobileTelephoneNumber = tel;
                            // A line typed both WORK and FAX passes this check and the WORK-only
                            // check below, so it sets BusinessFaxNumber and
                            // BusinessTelephoneNumber together.
                            tel = GetPhoneNumber(ref node, new string[] { "WORK", "FAX" });
                            if (tel.Length > 0) cp.BusinessFaxNumber = tel;
                            tel = GetPhoneNumber(ref node, new string[] { "WORK" });
                            if (tel.Length > 0) cp.BusinessTelephoneNumber = tel;
                            tel = GetPhoneNumber(ref node, new string[] { "HOME" });
                            if (tel.Length > 0) cp.HomeTelephoneNumber = tel;
                            break;
                        case "ADR":
                            string temp;
                            // Indexes 2 to 6 are the street, city, state, postal code and country
                            // components of ADR. A line typed both HOME and WORK fills both
                            // address sets.
                            temp = GetAddress(ref node, new string[] { "HOME" });
                            if (!string.IsNullOrEmpty(temp))
                            {
                                if (temp.Length > 0)
                                {
                                    // Empty entries are kept before indexing, so a blank
                                    // post-office-box or extended-address field keeps street and
                                    // city at their own indexes.
                                    string[] addr = temp.Split(";".ToCharArray(), StringSplitOptions.None);
                                    if (addr.Length > 2) 
                                        cp.HomeAddressStreet = addr[2];
                                    if (addr.Length > 3)
                                        cp.HomeAddressCity = addr[3];
                                    if (addr.Length > 4)
                                        cp.HomeAddressState = addr[4];
                                    if (addr.Length > 5)
                                        cp.HomeAddressCode = addr[5];
                                    if (addr.Length > 6)
                                        cp.HomeAddressCountry = addr[6];
                                    
                                }
                            }
                            temp = GetAddress(ref node, new string[] { "WORK" });
                            if (!string.IsNullOrEmpty(temp))
                            {
                                if (temp.Length > 0)
                                {
                                    string[] addr = temp.Split(";".ToCharArray(), StringSplitOptions.None);
                                    if (addr.Length > 2)
                                        cp.BusinessAddressStreet = addr[2];
                                    if (addr.Length > 3)
                                        cp.BusinessAddressCity = addr[3];
                                    if (addr.Length > 4)
                                        cp.BusinessAddressState = addr[4];
                                    if (addr.Length > 5)
                                        cp.BusinessAddressCode = addr[5];
                                    if (addr.Length > 6)
                                        cp.BusinessAddressCountry = addr[6];
                                }
                            }
                            break;
                        case "EMAIL":
                            // EMAIL and URL entries, like any other unlisted property, are read
                            // but not mapped.
                            break;
                        case "URL":
                            break;
                        default:
                            break;
                    }
                }

            }
            catch
            {
                cp = null;
            }
            return cp;
        }

        /// <summary>
        /// Returns the value only for a TEL node with parameters that include every name in parms.
        /// Otherwise it returns an empty string, which the caller treats as no match.
        /// </summary>
        private static string GetPhoneNumber(ref VNode vnode, string[] parms)
        {
            if (vnode.NodeName.Trim().ToUpper() == "TEL" && vnode.Parameters != null && Str1IsContainStr2(vnode.Parameters, parms))
            {
                return vnode.NodeValue;
            }
            return string.Empty;
        }

        /// <summary>
        /// Same test as GetPhoneNumber, applied to ADR nodes.
        /// </summary>
        private static string GetAddress(ref VNode vnode, string[] parms)
        {
            if (vnode.NodeName.Trim().ToUpper() == "ADR" && vnode.Parameters != null && Str1IsContainStr2(vnode.Parameters, parms))
            {
                return vnode.NodeValue;
            }
            return string.Empty;
        }

        /// <summary>
        /// Maps type parameters to a fixed label string. The combined HOME+FAX and WORK+FAX checks
        /// come before the single HOME and WORK checks, so "HOME;FAX" gets the fax label. Null or
        /// unmatched parameters get the Other label.
        /// </summary>
        private static string getLabel(string[] parms)
        {
            if (parms == null)
                return "_$!<Other>!$_";
            if (Str1IsContainStr2(parms, new string[] { "HOME", "FAX" }))
                return "_$!<HomeFAX>!$_";
            if (Str1IsContainStr2(parms, new string[] { "WORK", "FAX" }))
                return "_$!<WorkFAX>!$_";
            if (Str1IsContainStr2(parms, new string[] { "HOME" }))
                return "_$!<Home>!$_";
            if (Str1IsContainStr2(parms, new string[] { "WORK" }))
                return "_$!<Work>!$_";
            if (Str1IsContainStr2(parms, new string[] { "PAGER" }))
                return "_$!<Pager>!$_";
            if (Str1IsContainStr2(parms, new string[] { "CELL" }))
                return "_$!<Mobile>!$_";
            return "_$!<Other>!$_";
        }

        /// <summary>
        /// True when every entry of str2 appears in str1, ignoring case and surrounding spaces; an
        /// empty str2 gives true. For example, ["WORK","VOICE"] contains ["work"], but ["WORK"]
        /// does not contain ["WORK","FAX"].
        /// </summary>
        private static bool Str1IsContainStr2(string[] str1, string[] str2)
        {
            foreach (string s2 in str2)
            {
                bool b2 = false;
                foreach (string s1 in str1)
                {
                    if (s1.ToLower().Trim() == s2.ToLower().Trim())
                        b2 = true;
                }
                if (!b2)
                    return false;
            }
            return true;
        }

    }


}
