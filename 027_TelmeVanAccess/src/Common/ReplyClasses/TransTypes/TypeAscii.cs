/*
 * Parses a diagnostic ASCII message of up to 100 bytes from raw reply bytes and builds the command
 * that stores it as an NVarChar of that length.
 */
using System;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Text;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeAscii
    /// </summary>
    [Serializable]
    public class TypeAscii : SCPReplyTransaction
    {
        private string m_sMessage;
        public string Message
        {
            get { return m_sMessage; }
            set { m_sMessage = value; }
        }

        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_DIAG_MESSAGE = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// The message occupies bytes 16-115, so the input needs at least 116 bytes; the default
        /// 120-byte buffer covers it.
        /// </summary>
        private const int MAX_MESSAGE_LENGTH = 100;

        public override string Description
        {
            get
            {
                return String.Format(
                    "{0}{1}\tMessage:{2}",
                    base.Description,
                    Environment.NewLine,
                    Message);
            }
        }

        public TypeAscii()
            : this(-1, new byte[120])
        {
        }
        [System.ComponentModel.Localizable(false)]
        public TypeAscii(short Panel, byte[] baRawData)
            : base(Panel, baRawData)
        {
            try
            {
                // Bytes outside the ASCII range decode as '?', and only trailing NUL characters
                // are trimmed, so a NUL inside the text is kept; an all-zero block gives an empty
                // message.
                Message = System.Text.Encoding.ASCII.GetString(baRawData, INDEX_DIAG_MESSAGE, MAX_MESSAGE_LENGTH).TrimEnd('\0');
                // Assigned after the base constructor, so this 0 replaces any code the base
                // derived.
                TransCode = 0; //ASCII Messages share same Translation
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }
        protected override System.Data.SqlClient.SqlCommand CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            var command = new System.Data.SqlClient.SqlCommand("ID_TransASCIICreate", connection);

            var param = new System.Data.SqlClient.SqlParameter("@CharBuffer", System.Data.SqlDbType.NVarChar, MAX_MESSAGE_LENGTH);
            SqlParamHelper.SetString(param, m_sMessage);
            command.Parameters.Add(param);
            return command;
        }
    }
}
