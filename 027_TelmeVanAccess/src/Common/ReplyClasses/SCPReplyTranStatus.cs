/*
 * Holds a controller's transaction-buffer status report decoded from a raw byte reply. The
 * byte-array constructor reads four 32-bit values (buffer size, oldest, last reported and last
 * logged transaction) and one 16-bit disabled value at fixed offsets into the properties.
 * Description turns those values into a single tab-separated line of text.
 * CreateCommandWithParameters gives a stored-procedure command named ID_Status_402 on the
 * connection the caller passes in.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Extensions;
using System.Data;


namespace TelmeVan.Access.Common.ReplyClasses
{
    [Serializable]
    public class SCPReplyTranStatus : SCPReplyStatusReportBase
    {
        private Int32 m_nTransBufferSize;
        private Int32 m_nOldest;
        private Int32 m_nLastReported;
        private Int32 m_nLastLogged;
        private Int16 m_nDisabled;

        // Index constants
        private const Int32 INDEX_TRANSACTION_BUFFER_SIZE = 0;
        /// <summary>
        /// Byte offsets into the raw reply. Each Int32 takes four bytes, so the values sit back to
        /// back. Because the Int16 disabled value starts at 16, the array must hold at least 18
        /// bytes.
        /// </summary>
        private const Int32 INDEX_OLDEST_TRANSACTION = 4;
        private const Int32 INDEX_LAST_REPORTED = 8;
        private const Int32 INDEX_LAST_LOGGED = 12;
        private const Int32 INDEX_DISABLED = 16;


        #region Public Properties
        public Int32 TransactionBufferSize
        {
            get { return m_nTransBufferSize; }
            set { m_nTransBufferSize = value; }
        }

        public Int32 OldestTransaction
        {
            get { return m_nOldest; }
            set { m_nOldest = value; }
        }

        public Int32 LastReportedTransaction
        {
            get { return m_nLastReported; }
            set { m_nLastReported = value; }
        }

        public Int32 LastLoggedTransaction
        {
            get { return m_nLastLogged; }
            set { m_nLastLogged = value; }
        }

        public Int16 Disabled
        {
            get { return m_nDisabled; }
            set { m_nDisabled = value; }
        }

        [System.ComponentModel.Localizable(false)]
        public override String Description
        {
            get
            {
                // Builds one line with no line breaks, with each value preceded by a tab and its
                // label. For example, "\tTransaction Buffer Size:500\tOldest Transaction:12..."
                // and so on through "\tDisabled:0".
                String description =
                    "\tTransaction Buffer Size:" + this.TransactionBufferSize.ToString() +
                    "\tOldest Transaction:" + this.OldestTransaction.ToString() +
                    "\tLast Reported:" + this.LastReportedTransaction.ToString() +
                    "\tLast Logged:" + this.LastLoggedTransaction.ToString() +
                    "\tDisabled:" + this.Disabled.ToString();

                return description;
            }
        }

        #endregion


        #region Constructors
        [System.ComponentModel.Localizable(false)]
        public SCPReplyTranStatus()
        {
            // Any exception is passed to WriteToTrace and then rethrown with a bare throw, which
            // keeps the original stack trace.
            try
            {
                this.Disabled = 0;
                this.LastLoggedTransaction = 0;
                this.LastReportedTransaction = 0;
                this.OldestTransaction = 0;
                this.TransactionBufferSize = 0;
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Decodes the reply in the byte order of the machine, as BitConverter always does. A null
        /// array or one shorter than 18 bytes makes BitConverter throw. That exception is traced
        /// and rethrown, so the caller gets no object back.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public SCPReplyTranStatus(Byte[] baRawData)
        {
            try
            {
                this.TransactionBufferSize = BitConverter.ToInt32(baRawData, INDEX_TRANSACTION_BUFFER_SIZE);
                this.OldestTransaction = BitConverter.ToInt32(baRawData, INDEX_OLDEST_TRANSACTION);
                this.LastReportedTransaction = BitConverter.ToInt32(baRawData, INDEX_LAST_REPORTED);
                this.LastLoggedTransaction = BitConverter.ToInt32(baRawData, INDEX_LAST_LOGGED);
                // Disabled is the only 16-bit value, so it reads just the two bytes at 16 and 17.
                this.Disabled = BitConverter.ToInt16(baRawData, INDEX_DISABLED);
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                throw;
            }
        }
        #endregion


        #region Protected Methods
        public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Adds no parameters here. The connection is attached as given and is not opened by
            // this method.
            SqlCommand recordTransaction = new SqlCommand("ID_Status_402", connection);
            recordTransaction.CommandType = CommandType.StoredProcedure;

            return recordTransaction;
        }

        public override void UpdateStatusIcon()
        {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {

            }
        }
        #endregion
    }
}
