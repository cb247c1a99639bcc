/*
 * Base for status reports that arrive as a run of 16-bit status values: a first index, a count and
 * a fixed block of 100 statuses are parsed from the reply data. Derived classes supply the
 * database command and status icon logic, and can collect per-item results through
 * UpdateStatusList into StatusReturnList.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using TelmeVan;
using TelmeVan.Extensions;
using TelmeVan.Text;

namespace TelmeVan.Access.Common.ReplyClasses
{
    [Serializable]
    public abstract class SCPReplyAssetSrBase : SCPReplyStatusReportBase
    {
        /// <summary>
        /// Layout: First at bytes 0-1, Count at bytes 2-3, then 100 two-byte statuses at bytes
        /// 4-203, so the input needs at least 204 bytes. SCPReply supplies 520.
        /// </summary>
        private const int INDEX_FIRST = 0;
        private const int INDEX_COUNT = INDEX_FIRST + 2;
        private const int INDEX_STATUS = INDEX_COUNT + 2;
        private const int MAX_STATUS = 100;
        private const int SHORT_SIZE = 2;

        protected short m_nFirst;
        protected short m_nCount;
        protected short[] m_nStatus;
        protected List<DatabaseIdStatus> _StatusReturnList;

        #region Public Properties

        public short First
        {
            get
            {
                return m_nFirst;
            }
            set
            {
                m_nFirst = value;
            }
        }
        public short Count
        {
            get
            {
                return m_nCount;
            }
            set
            {
                m_nCount = value;
            }
        }
        protected short[] Status
        {
            get
            {
                return m_nStatus;
            }
            set
            {
                m_nStatus = value;
            }
        }

        [Localizable(false)]
        public override string Description
        {
            get
            {
                // Delimits all 100 statuses, not only the first Count of them.
                return "\tFirst:" + First.ToString() + "\tCount:" + Count.ToString()
                    + Environment.NewLine + TextHelper.Instance.Delimit(Status);
            }
        }

        public List<DatabaseIdStatus> StatusReturnList
        {
            get
            {
                return _StatusReturnList;
            }
        }
        #endregion

        /// <summary>
        /// Redeclared abstract, so every concrete report must implement both.
        /// </summary>
        public abstract override SqlCommand CreateCommandWithParameters(SqlConnection connection);
        public abstract override void UpdateStatusIcon();

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        [Localizable(false)]
        public SCPReplyAssetSrBase()
        {
            try
            {
                // Gives zero first and count and 100 zeroed statuses, the same array size as a
                // parsed instance.
                First = 0;
                Count = 0;
                Status = new short[MAX_STATUS];
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        [Localizable(false)]
        public SCPReplyAssetSrBase(byte[] baRawData)
        {
            try
            {
                int i = INDEX_STATUS;
                First = BitConverter.ToInt16(baRawData, INDEX_FIRST);
                Count = BitConverter.ToInt16(baRawData, INDEX_COUNT);
                Status = new short[MAX_STATUS];
                // All 100 slots are read whatever Count says; slots past Count hold whatever bytes
                // the buffer has at those offsets.
                for (int n = 0; n < MAX_STATUS; n++)
                {
                    Status[n] = BitConverter.ToInt16(baRawData, i);
                    i = i + SHORT_SIZE;
                }
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                throw;
            }
        }

        public void UpdateStatusList(short databaseId, short mercuryIndex, string name, short status)
        {
            // The list is created on first use, so StatusReturnList is null until UpdateStatusList
            // has been called once. Repeated ids are appended, not merged.
            if (_StatusReturnList == null)
            {
                _StatusReturnList = new List<DatabaseIdStatus>();
            }

            _StatusReturnList.Add(new DatabaseIdStatus(databaseId, mercuryIndex, name, status));
        }

        #endregion
    }

}
