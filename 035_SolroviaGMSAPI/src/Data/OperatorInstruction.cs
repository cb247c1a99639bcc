/*
 * Serializable holder for an alarm name and the site and area it belongs to. A new instance has a
 * null alarm, site 0xFFFF and area 255, the largest values of their types. The setters store
 * values without checks.
 */
using System;

namespace Solrovia.GMS_API.Data
{
    [Serializable()]
    public class OperatorInstruction
    {
        private string m_alarm = null;
        private UInt16 m_siteNumber = 0xFFFF;
        private byte m_areaNumber = 255;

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

        public byte AreaNumber
        {
            get
            {
                return m_areaNumber;
            }
            set
            {
                m_areaNumber = value;
            }  
        }

        public OperatorInstruction() { }
    }

}
