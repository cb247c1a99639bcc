using System;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeWebActivity
    /// </summary>
    [Serializable]
    public class TypeWebActivity : SCPReplyTransaction
    {
        private const int IndexTransactionArg = 16;

        /// <summary>
        /// The web operation type is at byte 16, the acting user id at 17, and the affected user id
        /// at 18.
        /// </summary>
        private const int IndexType = 16;
        private const int IndexCurUserId = 17;

        private const int IndexObjectUserId = 18;
        /// <summary>
        /// The affected user name is a fixed 16-byte ASCII field at bytes 19 to 34, padded with
        /// zeros.
        /// </summary>
        private const int IndexObjectUser = 19;
        private const int ObjectUserArraySize = 16;


        /// <summary>
        /// No-Parameter constructor.
        /// </summary>
        public TypeWebActivity()
            : this(-1, new byte[120])
        {
        }
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="panel"></param>
        /// <param name="baRawData"></param>
        [System.ComponentModel.Localizable(false)]
        public TypeWebActivity(short panel, byte[] baRawData)
            : base(panel, baRawData)
        {
            try
            {
                WebType = baRawData[IndexType];
                CurUserId = baRawData[IndexCurUserId];

                ObjectUserId = baRawData[IndexObjectUserId];
                var objUserLen = ObjectUserArraySize;
                // Trailing zero bytes are dropped before decoding so padding never reaches the
                // name; an all-zero field yields an empty string. Zeros in the middle are kept.
                while (objUserLen > 0 && baRawData[IndexObjectUser + objUserLen - 1] == 0)
                {
                    --objUserLen;
                }
                ObjectUser = System.Text.Encoding.ASCII.GetString(baRawData, IndexObjectUser, objUserLen);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Object user name
        /// </summary>
        public string ObjectUser
        {
            get;
            set;
        }

        /// <summary>
        /// Object user id
        /// </summary>
        public byte ObjectUserId
        {
            get;
            set;
        }

        /// <summary>
        /// Current operation user id
        /// </summary>
        public byte CurUserId
        {
            get;
            set;
        }

        /// <summary>
        /// Type of web interface operation
        /// </summary>
        public byte WebType
        {
            get;
            set;
        }

        /// <summary>
        /// Creates a database command to store the reply transaction in the Database.
        /// </summary>
        /// <param name="connection">SQLConnection object of the active connection</param>
        /// <returns>SqlCommand</returns>
        protected override System.Data.SqlClient.SqlCommand CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            // Only the procedure name is set; none of the decoded web fields are passed as
            // parameters here.
            var command = new System.Data.SqlClient.SqlCommand("ID_TransWebCreate", connection);

            return command;
        }
    }
}
