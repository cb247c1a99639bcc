/*
 * Decodes a use-limit reply into a 16-bit use limit and a 64-bit card number, then sends both
 * through ID_TransUseLimitCreate. The constructor parses the buffer and
 * CreateCommandWithParameters reads the values back through the properties.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

/*****************************************************************************
'
'	CLASS:	TypeUseLimit
'
'	DESCRIPTION:
'		This object represents the Use Limit transaction.
'
'	CONSTRUCTOR ARGUMENTS:
'		nPanel - number of panel the information comes from
'		baRawData - the raw binary date containing the transaction
'
*****************************************************************************/

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeUseLimit : SCPReplyTransaction
    {
        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_USE_LIMIT = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// The card number starts four bytes after the use limit, so bytes 18 and 19 are not read
        /// and the card number covers offsets 20 to 27.
        /// </summary>
        private const int INDEX_CARD_NUMBER = INDEX_USE_LIMIT + 4;

        private Int16 m_nUseLimit;
        private Int64 m_nCardNumber;

        // Data Properties

        public Int16 UseLimit
        {
            get
            {
                return m_nUseLimit;
            }
            set
            {
                m_nUseLimit = value;
            }
        }

        public Int64 CardNumber
        {
            get
            {
                return m_nCardNumber;
            }
            set
            {
                m_nCardNumber = value;
            }
        }

        public override string Description
        {
            get
            {
                string s = base.Description +
                    Environment.NewLine +
                    "\tCard #:" + this.CardNumber.ToString() +
                    "\tUse Limit:" + this.UseLimit.ToString();

                return s;
            }
        }

        /// <summary>
        /// Uses a zeroed 104-byte buffer rather than 120 bytes. Any buffer of 28 bytes or more
        /// parses, and this one gives zero for both values.
        /// </summary>
        public TypeUseLimit() : this(-1, new byte[104])
        {
        }

        [System.ComponentModel.Localizable(false)]
        public TypeUseLimit(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                this.UseLimit = BitConverter.ToInt16(baRawData, INDEX_USE_LIMIT);
                // A signed 64-bit read in host byte order, so a value with the top bit set comes
                // out negative.
                this.CardNumber = BitConverter.ToInt64(baRawData, INDEX_CARD_NUMBER);
            }
            catch (Exception e)
            {
                // A buffer under 28 bytes throws during parsing; the error is traced and rethrown.
                e.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            SqlCommand cmd = new SqlCommand("ID_TransUseLimitCreate", connection);
            SqlParameter param = new SqlParameter("@Use_Count", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.UseLimit);
            cmd.Parameters.Add(param);
            // BigInt matches the Int64 property, so the card number is sent without narrowing.
            param = new SqlParameter("@Card_Number", System.Data.SqlDbType.BigInt);
            SqlParamHelper.SetLong(param, this.CardNumber);
            cmd.Parameters.Add(param);

            return cmd;
        }

    }
}
