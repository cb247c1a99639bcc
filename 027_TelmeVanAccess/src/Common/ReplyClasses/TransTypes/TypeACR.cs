/*
 * Parses an access-control-flags transaction from raw reply bytes after the base transaction has
 * parsed its own part, shows the three values through Description, and builds the command that
 * stores them. The command copies the parsed properties into its parameters, so it reflects
 * whatever the constructor read or a caller later set.
 */
using System;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Text;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeAcr
    /// </summary>
    [Serializable]
    public class TypeACR : SCPReplyTransaction
    {
        private short m_nCurrentAccessControlFlags;
        public short CurrentControlFlags
        {
            get { return m_nCurrentAccessControlFlags; }
            set { m_nCurrentAccessControlFlags = value; }
        }

        private short m_nPriorAccessControlFlags;
        public short PriorControlFlags
        {
            get { return m_nPriorAccessControlFlags; }
            set { m_nPriorAccessControlFlags = value; }
        }

        private short m_nPriorMode;
        public short PriorMode
        {
            get { return m_nPriorMode; }
            set { m_nPriorMode = value; }
        }

        /// <summary>
        /// The type-specific fields start at byte 16: current flags at 16-17, prior flags at 18-19
        /// and prior mode at 20-21, so the input needs at least 22 bytes.
        /// </summary>
        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_CUR_FLAGS = INDEX_TRANSACTION_ARG;
        private const int INDEX_PREV_FLAGS = INDEX_CUR_FLAGS + sizeof(Int16);
        private const int INDEX_PREV_MODE = INDEX_PREV_FLAGS + sizeof(Int16);

        public override string Description
        {
            get
            {
                return String.Format("{0}{1}\tACR Current Flags:{2}\tACR Prior Flags:{3}\tACR Prior Mode:{4}",
                    base.Description,
                    Environment.NewLine,
                    CurrentControlFlags.ToString(), PriorControlFlags.ToString(),
                    PriorMode.ToString());
            }
        }
        /// <summary>
        /// Builds an instance from panel -1 and 120 zero bytes, so all three values parse as 0.
        /// </summary>
        public TypeACR()
            : this(-1, new byte[120])
        {
        }
        [System.ComponentModel.Localizable(false)]
        public TypeACR(short PanelNumber, byte[] baRawData)
            : base(PanelNumber, baRawData)
        {
            try
            {
                // These reads run after the base constructor, so the base has already used the
                // same buffer; a buffer too short throws here and is traced and rethrown.
                CurrentControlFlags = BitConverter.ToInt16(baRawData, INDEX_CUR_FLAGS);
                PriorControlFlags = BitConverter.ToInt16(baRawData, INDEX_PREV_FLAGS);
                PriorMode = BitConverter.ToInt16(baRawData, INDEX_PREV_MODE);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }
        protected override System.Data.SqlClient.SqlCommand CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            // Parameters are added by name, and the three 16-bit values go out as SmallInt.
            var command = new System.Data.SqlClient.SqlCommand("ID_TransAcrCreate", connection);

            var param = new System.Data.SqlClient.SqlParameter("@Actl_Flags", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, CurrentControlFlags);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@Prior_Flags", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, PriorControlFlags);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@Prior_Mode", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, PriorMode);
            command.Parameters.Add(param);
            
            // @SystemGeneratedFlag is an output parameter with no value set here; the stored
            // procedure fills it and the caller can read it after execution.
            param = new System.Data.SqlClient.SqlParameter("@SystemGeneratedFlag", System.Data.SqlDbType.SmallInt) {Direction = System.Data.ParameterDirection.Output};
            command.Parameters.Add(param);

            return command;
        }
    }
}
