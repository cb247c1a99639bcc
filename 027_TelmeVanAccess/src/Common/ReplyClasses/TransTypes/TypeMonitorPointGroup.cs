/*
 * Decodes a monitor point group reply from the raw transaction buffer into three values: a mask
 * count, an active point count and a fixed list of twenty 16-bit entries. It then maps those
 * values onto parameters of the ID_TransMPGCreate stored procedure. The constructor reads its own
 * fields from offset 16 onward, after the base class has processed the same buffer.
 * CreateCommandWithParameters reads the list back as ten pairs, so both the parsing and the
 * command building depend on the list holding at least twenty entries.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

/******************************************************************************
'
'	CLASS:	TypeMonitorPointGroup
'
'	DESCRIPTION:
'		This object represents the Monitor Point Group transaction.
'
'	CONSTRUCTOR ARGUMENTS:
'		nPanel - number of panel the information comes from
'		baRawData - the raw binary date containing the transaction
'
'******************************************************************************/

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeMonitorPointGroup : SCPReplyTransaction
    {
        /// <summary>
        /// Payload fields start at byte 16; the bytes before it are left to the base class.
        /// </summary>
        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_MASK_COUNT = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// Each count is two bytes wide, so the mask count sits at 16, the active point count at 18
        /// and the point list at 20.
        /// </summary>
        private const int INDEX_ACTIVE_POINTS = INDEX_MASK_COUNT + 2;
        private const int INDEX_POINT_LIST = INDEX_ACTIVE_POINTS + 2;

        /// <summary>
        /// Twenty shorts take 40 bytes, so the list spans offsets 20 to 59 and an incoming buffer
        /// needs at least 60 bytes.
        /// </summary>
        private const int MAX_MONITOR_POINT_LIST = 20;

        private const int SIZE_SHORT = 2;

        private Int16 m_nMaskCount;
        private Int16 m_nActiveMonitorPoints;
        private Int16[] m_nMonitorPointList;

        public Int16 MaskCount
        {
            get
            {
                return m_nMaskCount;
            }
            set
            {
                m_nMaskCount = value;
            }
        }

        public Int16 ActiveMonitorPoints
        {
            get
            {
                return m_nActiveMonitorPoints;
            }
            set
            {
                m_nActiveMonitorPoints = value;
            }
        }

        /// <summary>
        /// The setter stores whatever array it is given, but CreateCommandWithParameters indexes
        /// entries 0 to 19, so any replacement needs at least twenty elements.
        /// </summary>
        public Int16[] MonitorPointList
        {
            get
            {
                return m_nMonitorPointList;
            }
            set
            {
                m_nMonitorPointList = value;
            }
        }

        public override string Description
        {
            get
            {
                // The list is rendered as one comma-separated run of all twenty raw values,
                // including slots beyond the active count.
                string s = base.Description +
                    Environment.NewLine +
                    "\tMask Count:" + this.MaskCount.ToString() +
                    "\tActive  Monitor Points:" + this.ActiveMonitorPoints.ToString() +
                    Environment.NewLine +
                    "\tMonitorPointList:" + TelmeVan.Text.TextHelper.Instance.Delimit(this.MonitorPointList, ",");

                return s;
            }
        }

        /// <summary>
        /// Uses panel -1 and a zeroed 120-byte buffer, so every parsed value comes out as zero.
        /// </summary>
        public TypeMonitorPointGroup() : this(-1, new byte[120])
        {
        }

        [System.ComponentModel.Localizable(false)]
        public TypeMonitorPointGroup(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                // The base constructor has already run with the same buffer before any of these
                // reads happen.
                int nPointer = INDEX_POINT_LIST;
                this.MaskCount = BitConverter.ToInt16(baRawData, INDEX_MASK_COUNT);
                this.ActiveMonitorPoints = BitConverter.ToInt16(baRawData, INDEX_ACTIVE_POINTS);
                this.MonitorPointList = new Int16[MAX_MONITOR_POINT_LIST];

                // Every slot is read regardless of ActiveMonitorPoints; for example, slot 19 comes
                // from offset 20 + 19 * 2 = 58, which is bytes 58 and 59.
                for (int i = 0; i < MAX_MONITOR_POINT_LIST; i++)
                {
                    nPointer = INDEX_POINT_LIST + (i * SIZE_SHORT);
                    // BitConverter uses the host's byte order, so the buffer is assumed to store
                    // each short that way.
                    this.MonitorPointList[i] = BitConverter.ToInt16(baRawData, nPointer);
                }
            }
            catch (Exception e)
            {
                // A read past the end of the buffer makes BitConverter throw. The exception is
                // traced and rethrown, so construction fails rather than returning a half-filled
                // object.
                e.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // The list is sent as ten pairs: even slot i goes to @MP(i/2+1) and the odd slot after
            // it goes to @Type(i/2+1). For example, slot 6 becomes @MP4 and slot 7 becomes @Type4.
            SqlCommand cmd = new SqlCommand("ID_TransMPGCreate", connection);
            // The mask count and active count go first as SmallInt values, copied unchanged from
            // the parsed fields.
            SqlParameter param = new SqlParameter("@Mask_Count", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MaskCount);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@NumActiveMonitorPoints", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.ActiveMonitorPoints);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP1", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[0]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type1", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[1]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP2", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[2]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type2", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[3]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP3", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[4]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type3", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[5]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP4", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[6]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type4", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[7]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP5", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[8]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type5", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[9]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP6", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[10]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type6", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[11]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP7", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[12]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type7", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[13]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP8", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[14]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type8", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[15]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP9", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[16]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type9", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[17]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@MP10", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[18]);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@Type10", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.MonitorPointList[19]);
            cmd.Parameters.Add(param);

            // This method only builds the command and its parameters; it neither opens the
            // connection nor executes anything.
            return cmd;
        }


    }
}
