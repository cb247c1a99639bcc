/*
 * Pairs a name and numeric ID with a text list of site numbers. It answers whether a given site
 * number falls in that list by parsing the list on every call.
 */
using System;

namespace Solrovia.GMS_API.AccessControl
{


    public class SiteGroup
    {
        String m_name;
        UInt16 m_id;
        String m_rangeString = String.Empty;

        public SiteGroup(String name, String rangeString, UInt16 id)
        {
            m_name = name;
            m_rangeString = rangeString;
            m_id = id;
        }

        public bool ContainsSite(int siteNo)
        {
            // An empty range string matches no site at all.
            if (m_rangeString == "")
                return false;
            else
            {
                // Example with "04,08-10" and siteNo 9: "04" parses to 4, which does not match.
                // "08-10" gives min 8 and max 10, and 9 lies within that range, so the method
                // returns true.
                string[] ranges = RangeString.Split(",".ToCharArray()); // ranges are single numbers or inclusive '-' separated pairs,
                foreach (string range in ranges)                         // e.g. 01,04,08-10
                {
                    if (range.Contains("-"))
                    {
                        string[] lowerUpper = range.Split("-".ToCharArray());
                        // UInt16.Parse throws FormatException or OverflowException on bad text,
                        // and the exception leaves this method.
                        ushort min = UInt16.Parse(lowerUpper[0]);
                        ushort max = UInt16.Parse(lowerUpper[1]);
                        if (siteNo >= min && siteNo <= max)
                            return true;
                    }
                    else
                    {
                        if (UInt16.Parse(range) == siteNo)
                            return true;
                    }
                }
                return false;
            }
        }

        public String RangeString { get { return m_rangeString; } }

        public UInt16 ID { get { return m_id; } }
    }
}
