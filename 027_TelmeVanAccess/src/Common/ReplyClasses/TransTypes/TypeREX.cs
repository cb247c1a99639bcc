/*
 * Decodes a request-to-exit reply, whose only payload is a 16-bit REX number at offset 16, and
 * writes it through ID_TransREXCreate together with the inherited user-ignored flag. The
 * constructor parses after the base class has processed the same buffer, and
 * CreateCommandWithParameters reads the parsed value back through the property.
 */
using System;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

/******************************************************************************
'
'	CLASS:	TypeREX
'
'	DESCRIPTION:
'		This object represents the Request to Exit (REX) transaction.
'
'	CONSTRUCTOR ARGUMENTS:
'		nPanel - number of panel the information comes from
'		baRawData - the raw binary date containing the transaction
'
'******************************************************************************/

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeREX : SCPReplyTransaction
    {
        private const int INDEX_TRANSACTION_ARG = 16;
        /// <summary>
        /// The REX number occupies bytes 16 and 17, so a buffer needs at least 18 bytes.
        /// </summary>
        private const int INDEX_REX = INDEX_TRANSACTION_ARG;

        private Int16 m_nRequestToExitNumber;

        // Data Properties

        public Int16 REX_Number
        {
            get
            {
                return m_nRequestToExitNumber;
            }
            set
            {
                m_nRequestToExitNumber = value;
            }
        }

        public override string Description
        {
            get
            {
                string s = base.Description +
                    Environment.NewLine +
                    "\tRequest To Exit #:" + this.REX_Number.ToString();

                return s;
            }
        }

        /// <summary>
        /// Panel -1 and a zeroed 120-byte buffer give a REX number of zero.
        /// </summary>
        public TypeREX() : this(-1, new byte[120])
        {
        }

        [System.ComponentModel.Localizable(false)]
        public TypeREX(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                // Throws if the buffer is shorter than 18 bytes; the catch traces the error and
                // rethrows it, so construction fails.
                this.REX_Number = BitConverter.ToInt16(baRawData, INDEX_REX);
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            SqlCommand cmd = new SqlCommand("ID_TransREXCreate", connection);
            SqlParameter param = new SqlParameter("@Rex_Number", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.REX_Number);
            cmd.Parameters.Add(param);

            // _ignoredByUser is inherited state and is sent alongside the REX number.
            param = new SqlParameter("@IgnoredByUser", System.Data.SqlDbType.Bit);
            SqlParamHelper.SetBool(param, _ignoredByUser);
            cmd.Parameters.Add(param);

            return cmd;
        }

    }
}
