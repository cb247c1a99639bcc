/*
 * Serializable pair of an alarm name and a site number, like OperatorInstruction but without an
 * area. The alarm starts null and the site starts at 0xFFFF, the UInt16 maximum.
 */
using System;

namespace Solrovia.GMS_API.Data
{
    [Serializable()]
    public class UserDefinedEventInstruction
    {
        private string m_alarm = null;
        private UInt16 m_siteNumber = 0xFFFF;

        public string Alarm
        {
            get
            {
                return m_alarm;
            }
            set
            {
                m_alarm = value;
            }    
        }

        public UInt16 SiteNumber
        {
            get
            {
                return m_siteNumber;
            }
            set
            {
                m_siteNumber = value;
            }  
        }

        public UserDefinedEventInstruction() { }
    }
}
