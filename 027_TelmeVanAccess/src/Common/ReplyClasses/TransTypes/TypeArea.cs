/*
 * Parses an area transaction from raw reply bytes (a 16-bit status, two 32-bit occupancy counts
 * and a 16-bit prior status) and builds the command that stores them. The constructor writes the
 * backing fields directly after the base constructor has run, and Description and
 * CreateCommandWithParameters read them back through the properties.
 */
using System;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Text;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeArea
    /// </summary>
    [Serializable]
    public class TypeArea : SCPReplyTransaction
    {
        private short _Status;
        public short Status
        {
            get { return _Status; }
            set { _Status = value; }
        }

        private int _OccupancyCount;
        public int OccupancyCount
        {
            get { return _OccupancyCount; }
            set { _OccupancyCount = value; }
        }

        private int _SpecialOccupancyCount;
        public int SpecialOccupancyCount
        {
            get { return _SpecialOccupancyCount; }
            set { _SpecialOccupancyCount = value; }
        }

        private short _PriorStatus;
        public short PriorStatus
        {
            get { return _PriorStatus; }
            set { _PriorStatus = value; }
        }

        private const int INDEX_TRANSACTION_ARG = 16;
        /// <summary>
        /// Offsets advance in 4-byte steps: status at 16, occupancy at 16 + 4 = 20, special
        /// occupancy at 20 + 4 = 24 and prior status at 24 + 4 = 28. Status sits in a 4-byte slot
        /// but only its first two bytes are read, and the input needs at least 30 bytes.
        /// </summary>
        private const int INDEX_STATUS = INDEX_TRANSACTION_ARG;
        private const int INDEX_OCCUPANCY = INDEX_STATUS + sizeof(Int32);
        private const int INDEX_SPECIAL_OCCUPANCY = INDEX_OCCUPANCY + sizeof(Int32);
        private const int INDEX_PRIOR_STATUS = INDEX_SPECIAL_OCCUPANCY + sizeof(Int32);

        public override string Description
        {
            get
            {
                // Description lists Status and PriorStatus before the two occupancy counts, an
                // order that differs from the byte layout.
                return String.Format("{0}{1}\tStatus = {2}\tPriorStatus = {3}\tOccupanceCount = {4}\tSpecialOccupancyCount = {5}",
                    base.Description,
                    Environment.NewLine,
                    Status.ToString(),
                    PriorStatus.ToString(),
                    OccupancyCount.ToString(),
                    SpecialOccupancyCount.ToString());
            }
        }

        /// <summary>
        /// The 120 zero bytes of the default constructor make every field 0.
        /// </summary>
        public TypeArea()
            : this(-1, new byte[120])
        {
        }
        [System.ComponentModel.Localizable(false)]
        public TypeArea(short Panel, byte[] baRawData)
            : base(Panel, baRawData)
        {
            try
            {
                // Status is read at INDEX_TRANSACTION_ARG, the same offset as INDEX_STATUS.
                _Status = BitConverter.ToInt16(baRawData, INDEX_TRANSACTION_ARG);
                // Occupancy counts are signed 32-bit values, so raw data can make them negative.
                _OccupancyCount = BitConverter.ToInt32(baRawData, INDEX_OCCUPANCY);
                _SpecialOccupancyCount = BitConverter.ToInt32(baRawData, INDEX_SPECIAL_OCCUPANCY);
                _PriorStatus = BitConverter.ToInt16(baRawData, INDEX_PRIOR_STATUS);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }
        protected override System.Data.SqlClient.SqlCommand CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            var command = new System.Data.SqlClient.SqlCommand("ID_TransAreaCreate", connection);

            // Status flags go out as SmallInt and the counts as Int, matching the field widths.
            var param = new System.Data.SqlClient.SqlParameter("@AreaStatusFlag", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, Status);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@OccupancyCount", System.Data.SqlDbType.Int);
            SqlParamHelper.SetInt(param, OccupancyCount);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@OccupancyCountSpecial", System.Data.SqlDbType.Int);
            SqlParamHelper.SetInt(param, SpecialOccupancyCount);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@PriorStatusFlag", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, PriorStatus);
            command.Parameters.Add(param);

            return command;
        }
    }
}
