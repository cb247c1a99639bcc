/*
 * Serializable set of staff search filters: a numeric staff ID and ten text fields. Every string
 * starts as string.Empty and the ID starts as 0, so a new instance carries no filter values. This
 * class does not decide how empty or zero fields are treated in a search. The setters store
 * exactly what they are given, so assigning null changes a field from empty to null.
 */
using System;

namespace Solrovia.GMS_API.Data
{
    [Serializable()]
    public class StaffSearchCriteria
    {
        /// <summary>
        /// As a ushort, the ID is limited to 0–65535, and 0 is the starting value.
        /// </summary>
        ushort m_staffID = 0;
        string m_name = string.Empty;
        string m_position = string.Empty;
        /// <summary>
        /// Held as plain text, the same as the other string criteria, and stored without any
        /// checks.
        /// </summary>
        string m_verificationCode = string.Empty;
        string m_businessPhone = string.Empty;
        string m_street = string.Empty;
        string m_city = string.Empty;
        string m_state = string.Empty;
        string m_zip = string.Empty;
        string m_homePhone = string.Empty;
        string m_mobilePhone = string.Empty;

        /// <summary>
        /// Leaves every field at its initializer. Set the wanted criteria through the properties
        /// after construction.
        /// </summary>
        public StaffSearchCriteria() 
        {        
        }

        public ushort StaffID
        {
            get
            {
                return m_staffID;
            }
            set
            {
                m_staffID = value;
            }            
        }
       	
        public string Name
        {
            get
            {
                return m_name;
            }
            set
            {
                m_name = value;
            }    
        }
               	
        public string Position
        {
            get
            {
                return m_position;
            }
            set
            {
                m_position = value;
            }    
        }
               	
        public string VerificationCode
        {
            get
            {
                return m_verificationCode;
            }
            set
            {
                m_verificationCode = value;
            }    
        }
               	
        public string BusinessPhone
        {
            get
            {
                return m_businessPhone;
            }
            set
            {
                m_businessPhone = value;
            }    
        }
               	
        public string Street
        {
            get
            {
                return m_street;
            }
            set
            {
                m_street = value;
            }    
        }
               	
        public string City
        {
            get
            {
                return m_city;
            }
            set
            {
                m_city = value;
            }    
        }
               	
        public string State
        {
            get
            {
                return m_state;
            }
            set
            {
                m_state = value;
            }    
        }
               	
        /// <summary>
        /// Kept as a string, so a value such as "01234" keeps its leading zero and codes containing
        /// letters are accepted.
        /// </summary>
        public string ZIP
        {
            get
            {
                return m_zip;
            }
            set
            {
                m_zip = value;
            }    
        }
        
        /// <summary>
        /// The phone fields are strings, so signs, spaces and dashes are kept as entered.
        /// </summary>
        public string HomePhone
        {
            get
            {
                return m_homePhone;
            }
            set
            {
                m_homePhone = value;
            }    
        }
               	
        public string MobilePhone
        {
            get
            {
                return m_mobilePhone;
            }
            set
            {
                m_mobilePhone = value;
            }
        }
    }
}
