/*
 * Decodes an SIO diagnostics reply into two values: a 16-bit length and a hex text rendering of
 * the fixed 100-byte block that follows it. Both are sent through ID_TransSIODiagCreate. The
 * constructor also sets TransCode to zero after parsing.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

/******************************************************************************
'
'	CLASS:	TypeSIODiagnostics
'
'	DESCRIPTION:
'		This object represents the SIO Diagnostics transaction.
'
'	CONSTRUCTOR ARGUMENTS:
'		nPanel - number of panel the information comes from
'		baRawData - the raw binary date containing the transaction
'
'******************************************************************************/

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeSIODiagnostics : SCPReplyTransaction
    {
        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_LENGTH = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// The dump starts right after the two-byte length, at offset 18.
        /// </summary>
        private const int INDEX_RAW_HEX_DUMP = INDEX_LENGTH + 2;

        /// <summary>
        /// The dump always covers 100 bytes starting at 18, so a buffer needs at least 118 bytes;
        /// the 120-byte default fits.
        /// </summary>
        private const int MAX_HEX_DUMP = 100;

        private Int16 m_nLength;
        private string m_sRawHexDump;
    
        // Data Properties

        public Int16 Length
        {
            get
            {
                return m_nLength;
            }
            set
            {
                m_nLength = value;
            }
        }

        public string RawHexDump
        {
            get
            {
                return m_sRawHexDump;
            }
            set
            {
                m_sRawHexDump = value;
            }
        }

        public override string Description
        {
            get
            {
                string s = base.Description +
                    Environment.NewLine +
                    "\tLength:" + this.Length.ToString() +
                    "\tRawHexDump:" + this.RawHexDump;

                return s;
            }
        }

        public TypeSIODiagnostics() : this(-1, new byte[120])
        {
        }

        [System.ComponentModel.Localizable(false)]
        public TypeSIODiagnostics(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                this.Length = BitConverter.ToInt16(baRawData, INDEX_LENGTH);
                // Length does not limit the dump. BitConverter.ToString renders each byte as two
                // hex digits separated by hyphens, for example 0A-FF-10.
                this.RawHexDump = BitConverter.ToString(baRawData, INDEX_RAW_HEX_DUMP, MAX_HEX_DUMP);
                // Overwrites whatever TransCode held after the base constructor ran.
                this.TransCode = 0;
            }
            catch (Exception e)
            {
                // A buffer shorter than 118 bytes makes one of the reads throw; the error is
                // traced and rethrown.
                e.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            SqlCommand cmd = new SqlCommand("ID_TransSIODiagCreate", connection);
            SqlParameter param = new SqlParameter("@LengthofMessage", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.Length);
            cmd.Parameters.Add(param);
            param = new SqlParameter("@CharBuffer", System.Data.SqlDbType.NVarChar, MAX_HEX_DUMP);
            SqlParamHelper.SetString(param, this.RawHexDump);
            cmd.Parameters.Add(param);

            return cmd;
        }

    }
}
