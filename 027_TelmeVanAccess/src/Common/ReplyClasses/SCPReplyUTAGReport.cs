/*
 * Parses a fixed-layout UTAG status report from raw reply bytes and builds the stored-procedure
 * command that records it. The constructor reads a 16-bit count and a 16-bit first value, then 64
 * 32-bit entries. Description renders the parsed values as text, and CreateCommandWithParameters
 * returns a command with no parameters.
 */
using System;
using TelmeVan.Access.Common.ColumnDisplayFormats;
using TelmeVan.Access.Common.Resource;
using TelmeVan.Extensions;
using TelmeVan.Text;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// Monitor reply class
    /// </summary>
    [Serializable]
    public class SCPReplyUTAGReport : SCPReplyStatusReportBase
    {
        private short m_nCount;
        public short Count
        {
            get { return m_nCount; }
            set { m_nCount = value; }
        }
        private short m_nFirst;
        public short First
        {
            get { return m_nFirst; }
            set { m_nFirst = value; }
        }

        private int[] m_nUtagList;
        public int[] List
        {
            get { return m_nUtagList; }
            set { m_nUtagList = value; }
        }
        /// <summary>
        /// Layout: Count at bytes 0-1, First at bytes 2-3 and the list from byte 4 in 4-byte steps,
        /// so the 64 entries end at byte 259 and the input needs at least 260 bytes.
        /// </summary>
        private const int INDEX_COUNT = 0;
        private const int INDEX_FIRST = INDEX_COUNT + sizeof(Int16);
        private const int INDEX_LIST = INDEX_FIRST + sizeof(Int16);
        private const int MAX_ARRAY_SIZE = 64;
        private const int INTEGER_SIZE = sizeof(int);

        [System.ComponentModel.Localizable(false)]
        public override string Description
        {
            get
            {
                // First is printed before Count, and the delimited list follows on its own line.
                return String.Format("\tFirst:{0}\tCount:{1}{2}{3}", First.ToString(), Count.ToString(), Environment.NewLine, TextHelper.Instance.Delimit(List));
            }
        }
        /// <summary>
        /// Contructor for SCPReplyUTAGReport() class
        /// </summary>
        /// <param name="baRawData">Byte array of raw data</param>
        [System.ComponentModel.Localizable(false)]
        public SCPReplyUTAGReport(byte[] baRawData)
        {
            // BitConverter reads in the machine's byte order and throws if too few bytes remain;
            // the catch traces the exception and rethrows it with its stack trace intact.
            try
            {
                int[] arr = new int[MAX_ARRAY_SIZE];
                int nCurrentIndex = INDEX_LIST;
                Count = BitConverter.ToInt16(baRawData, INDEX_COUNT);
                First = BitConverter.ToInt16(baRawData, INDEX_FIRST);

                List = new int[MAX_ARRAY_SIZE];
                // All 64 entries are read whatever Count says, so entries past Count keep whatever
                // the buffer held.
                for (int i = 0; i < MAX_ARRAY_SIZE; i++)
                {
                    List[i] = BitConverter.ToInt32(baRawData, nCurrentIndex); //index UTags
                    nCurrentIndex = nCurrentIndex + INTEGER_SIZE;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }
        /// <summary>
        /// Submits a database command to store the reply transaction in the Database
        /// </summary>
        /// <param name="connection">SQLConnection object of the active connection</param>
        /// <returns>SqlCommand</returns>
        public override System.Data.SqlClient.SqlCommand CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            // The stored procedure receives no parameters from this class.
            var command = new System.Data.SqlClient.SqlCommand("ID_Status_410", connection);
            command.CommandType = System.Data.CommandType.StoredProcedure;
            return command;
        }

        public override void UpdateStatusIcon()
        {
            using (var con = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
            }
        }
    }
}
