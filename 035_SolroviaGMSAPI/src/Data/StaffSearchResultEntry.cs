/*
 * Read-only row from a staff search. The ID, name, position and business phone are set once by the
 * constructor and exposed only through getters. ToStrings turns the row into a four-element string
 * array in a fixed order.
 */
using System;

namespace Solrovia.GMS_API.Data
{
    [Serializable()]
    public class StaffSearchResultEntry
    {
        ushort m_staffID = 0;
        string m_name = string.Empty;
        string m_position = string.Empty;
        string m_businessPhone = string.Empty;

        /// <summary>
        /// Arguments are stored as given, so a null argument replaces the empty-string default with
        /// null.
        /// </summary>
        public StaffSearchResultEntry(ushort staffID, string name, string position, string businessPhone)
        {
            m_staffID = staffID;
            m_name = name;
            m_position = position;
            m_businessPhone = businessPhone;        
        }

        public ushort StaffID
        {
            get
            {
                return m_staffID;
            }
        }
       	
        public string Name
        {
            get
            {
                return m_name;
            }
        }
               	
        public string Position
        {
            get
            {
                return m_position;
            }
        }
               	               	
        public string BusinessPhone
        {
            get
            {
                return m_businessPhone;
            }
        }

        /// <summary>
        /// Index 0 holds the ID as decimal text, 1 the name, 2 the position and 3 the phone. For
        /// example, ID 12 gives "12" at index 0. Null strings pass through as null elements.
        /// </summary>
        public string[] ToStrings()
        {
            string[] rt = new string[4];
            rt[0] = m_staffID.ToString();
            rt[1] = m_name;
            rt[2] = m_position;
            rt[3] = m_businessPhone;
            return rt;
        }
    }
}
