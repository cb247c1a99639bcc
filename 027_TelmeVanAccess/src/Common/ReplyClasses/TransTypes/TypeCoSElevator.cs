/*
 * Parses an elevator change-of-state transaction (two single bytes for previous floor status and
 * floor number) and builds the command that stores them along with the base's ignored-by-user
 * flag.
 */
using System;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeCoSElevator
    /// </summary>
    [Serializable]
    public class TypeCoSElevator : SCPReplyTransaction
    {
        private const int IndexTransactionArg = 16;

        /// <summary>
        /// Previous floor status is the byte at 16 and floor number the byte at 17, so the input
        /// needs at least 18 bytes.
        /// </summary>
        private const int IndexPrevFloorStatus = 16;
        private const int IndexFloorNumber = 17;


        /// <summary>
        /// No-Parameter constructor.
        /// </summary>
        public TypeCoSElevator()
            : this(-1, new byte[120])
        {
        }
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="panel"></param>
        /// <param name="baRawData"></param>
        [System.ComponentModel.Localizable(false)]
        public TypeCoSElevator(short panel, byte[] baRawData)
            : base(panel, baRawData)
        {
            try
            {
                // Each value is one raw byte, so both range 0-255; a buffer too short for byte 17
                // throws IndexOutOfRangeException, which the catch traces and rethrows.
                PrevFloorStatus = baRawData[IndexPrevFloorStatus];
                FloorNumber = baRawData[IndexFloorNumber];
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Floor number
        /// </summary>
        public byte FloorNumber
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the previous floor status
        /// </summary>
        public byte PrevFloorStatus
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
            var command = new System.Data.SqlClient.SqlCommand("ID_TransCosElevatorCreate", connection);

            // The byte values are widened to short for the SmallInt parameters.
            var param = new System.Data.SqlClient.SqlParameter("@FloorNumber", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, FloorNumber);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@PrevFloorStatus", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, PrevFloorStatus);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@IgnoredByUser", System.Data.SqlDbType.Bit);
            // _ignoredByUser is a field of the base transaction; this class never sets it.
            SqlParamHelper.SetBool(param, _ignoredByUser);
            command.Parameters.Add(param);

            return command;
        }

    }
}
