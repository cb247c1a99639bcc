/*
 * Serializable record of where a staff member is referenced. It holds site numbers, several
 * instruction and alarm lists, operator and user-defined-event instructions, and points. Each bool
 * flag sits next to a list with a similar name, but the class keeps them independent: setting a
 * flag does not fill a list, and filling a list does not set a flag. Every array starts null,
 * including Sites, which has no initializer. A reader therefore gets null for any list that was
 * never assigned and should check before indexing or iterating.
 */
using System;

namespace Solrovia.GMS_API.Data
{
    [Serializable()]
    public class StaffUsedIn
    {
        /// <summary>
        /// No initializer, so this is null until Sites is assigned.
        /// </summary>
        private ushort[] m_sites;

        /// <summary>
        /// Each getter below returns the stored array itself, not a copy. Changing an element
        /// through a getter changes the data held by this object.
        /// </summary>
        private string[] m_generalInstructionList         = null;
        private  bool m_alarmGroupInstruction             = false;
        private  string[] m_alarmGroupList                = null;
        private  bool m_localLocalAlarmInstruction        = false;
        private  string[] m_localAlarmList                = null;
        private  bool m_localNetworkAlarmInstruction      = false;
        private  string[] m_networkAlarmList              = null;
        private  bool m_globalList                        = false;
        /// <summary>
        /// Each OperatorInstruction pairs an alarm name with a site and area number. A site still
        /// at 0xFFFF or an area still at 255 was never set.
        /// </summary>
        private  OperatorInstruction[] m_operatorInstructionList = null;
        /// <summary>
        /// These entries carry an alarm name and a site, but no area.
        /// </summary>
        private UserDefinedEventInstruction[] m_userDefinedEventInstructionList = null;
        /// <summary>
        /// Each Point identifies a site, area, point number and point type.
        /// </summary>
        private Point[] m_pointList = null;

        public string[] GeneralInstructionList
        {
            get
            {
                return m_generalInstructionList;
            }
            set
            {
                m_generalInstructionList = value;
            }            
        }

        public bool AlarmGroupInstruction
        {
            get
            {
                return m_alarmGroupInstruction;
            }
            set
            {
                m_alarmGroupInstruction = value;
            }
        }
        
        public string[] AlarmGroupList
        {
            get
            {
                return m_alarmGroupList;
            }
            set
            {
                m_alarmGroupList = value;
            }    
        }
        
        public bool LocalLocalAlarmInstruction
        {
            get
            {
                return m_localLocalAlarmInstruction;
            }
            set
            {
                m_localLocalAlarmInstruction = value;
            }    
        }
        
        public string[] LocalAlarmList
        {
            get
            {
                return m_localAlarmList;
            }
            set
            {
                m_localAlarmList = value;
            }    
        }
        
        public bool LocalNetworkAlarmInstruction
        {
            get
            {
                return m_localNetworkAlarmInstruction;
            }
            set
            {
                m_localNetworkAlarmInstruction = value;
            }    
        }
        
        public string[] NetworkAlarmList
        {
            get
            {
                return m_networkAlarmList;
            }
            set
            {
                m_networkAlarmList = value;
            }    
        }
        
        public bool GlobalList
        {
            get
            {
                return m_globalList;
            }
            set
            {
                m_globalList = value;
            }    
        }
        
        public ushort[] Sites
        {
            get
            {
                return m_sites;
            }
            set
            {
                m_sites = value;
            }    
        }
        
        public OperatorInstruction[] OperatorInstructionList
        {
            get
            {
                return m_operatorInstructionList;
            }
            set
            {
                m_operatorInstructionList = value;
            }    
        }

        public UserDefinedEventInstruction[] UserDefinedEventInstructionList
        {
            get
            {
                return m_userDefinedEventInstructionList;
            }
            set
            {
                m_userDefinedEventInstructionList = value;
            }    
        }

        public Point[] PointList
        {
            get
            {
                return m_pointList;
            }
            set
            {
                m_pointList = value;
            }    
        }

        /// <summary>
        /// Leaves all flags false and all arrays null. Fill the properties after construction.
        /// </summary>
        public StaffUsedIn() { }
    }
}
