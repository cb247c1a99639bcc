/*
 * Reduces a marshaled GmsSystemParameters block to five serializable settings: partitioning, logon
 * attempts, lockup time, and whether lockup applies to operators and to service. The constructor
 * reads the source once, so later changes to that block are not reflected here. A null argument
 * throws NullReferenceException.
 */
using System;

namespace Solrovia.GMS_API.ServerEnvironment
{
    [Serializable()]
    public class SystemParameters
    {
        private Boolean     m_bPartitioningON;
        private byte        m_logAttempts;
        private short       m_lockupTime;
        private Boolean     m_lockupOperators;
        private Boolean     m_lockupService;

        public Boolean PartitioningON
        {
            get
            {
                return m_bPartitioningON;
            }
            set
            {
                m_bPartitioningON = value;
            }
        }

        public byte logAttempts
        {
            get
            {
                return m_logAttempts;
            }
            set
            {
                m_logAttempts = value;
            }
        }

        public short lockupTime
        {
            get
            {
                return m_lockupTime;
            }
            set
            {
                m_lockupTime = value;
            }
        }

        public Boolean lockupOperators
        {
            get
            {
                return m_lockupOperators;
            }
            set
            {
                m_lockupOperators = value;
            }
        }

        public Boolean lockupService
        {
            get
            {
                return m_lockupService;
            }
            set
            {
                m_lockupService = value;
            }
        }

        public SystemParameters(GmsSystemParameters gmsSysParms)
        {
            // Tests bit 9. For example, Flags1 = 0x0201 gives 0x0201 & 512 = 512, which is above
            // 0, so partitioning is on. The test still works when Flags1 is negative.
            m_bPartitioningON   = (gmsSysParms.Flags1 & GmsSystemParameters.PARTIONTION_BIT) > 0; 
            // Copied without range checks.
            m_lockupTime        = gmsSysParms.lockupTime;
            m_logAttempts       = gmsSysParms.logAttempts;
            // Bit 3 (value 8) and bit 4 (value 16) are tested separately, so both can be true. For
            // example, logFlags = 24 sets both.
            m_lockupOperators   = (gmsSysParms.logFlags & 8) > 0;
            m_lockupService     = (gmsSysParms.logFlags & 16) > 0;
        }
    }
}
