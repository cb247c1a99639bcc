/*
 * Decodes a controller's status reply for one area into a two-byte area number, a two-byte status
 * map and two four-byte occupancy counts. The fields are read at fixed offsets in the platform's
 * byte order. The area number keys the ID_Status_412 command built for the caller, and Description
 * shows all four values on one tab-separated line.
 */
using System.ComponentModel;
using System.Data.SqlClient;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Models;
using TelmeVan.StatusMonitor;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// This is a class that handles the reply from the SCP 
    /// for a status request for Software Command 412
    /// </summary>
    [System.Serializable]
    public class SCPReplySrArea : SCPReplyStatusReportBase
    {
        /// <summary>
        /// Public setters let callers change decoded values after construction. Description and
        /// CreateCommandWithParameters read the current values.
        /// </summary>
        private System.Int16 m_nAreaNumber;
        private System.Int16 m_nStatusMap;
        private System.Int32 m_nOccupancyCountStandard;
        private System.Int32 m_nOccupancyCountSpecial;

        /// <summary>
        /// Byte offsets of the four fields. The counts are Int32, so a reply needs at least 12
        /// bytes.
        /// </summary>
        private const int INDEX_AREA_NUMBER = 0;
        private const int INDEX_STATUS_MAP = 2;
        private const int INDEX_STANDARD_OCC_COUNT = 4;
        private const int INDEX_SPECIAL_OCC_COUNT = 8;

        public System.Int16 AreaNumber
        {
            get
            {
                return this.m_nAreaNumber;
            }
            set
            {
                this.m_nAreaNumber = value;
            }
        }

        public System.Int16 StatusMap
        {
            get
            {
                return this.m_nStatusMap;
            }
            set
            {
                this.m_nStatusMap = value;
            }
        }

        public System.Int32 StandardOccupancyCount
        {
            get
            {
                return this.m_nOccupancyCountStandard;
            }
            set
            {
                this.m_nOccupancyCountStandard = value;
            }
        }

        public System.Int32 SpecialOccupancyCount
        {
            get
            {
                return this.m_nOccupancyCountSpecial;
            }
            set
            {
                this.m_nOccupancyCountSpecial = value;
            }
        }

        [Localizable(false)]
        public override string Description
        {
            get
            {
                return "\t" + "Area Number:" + this.AreaNumber.ToString()
                    + "\t" + "Status Map:" + this.StatusMap.ToString()
                    + "\t" + "Standard Occupancy Count:" + this.StandardOccupancyCount.ToString()
                    + "\t" + "Special Occupancy Count:" + this.SpecialOccupancyCount.ToString();
            }
        }

        /// <summary>
        /// Zeroes all four fields; the catch only traces and rethrows.
        /// </summary>
        [Localizable(false)]
        public SCPReplySrArea()
        {
            try
            {
                this.AreaNumber = 0;
                this.StatusMap = 0;
                this.StandardOccupancyCount = 0;
                this.SpecialOccupancyCount = 0;
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Reads only the given bytes, with no database lookup and no controller id. A reply
        /// shorter than 12 bytes throws, and the error is traced and rethrown. Example on a
        /// little-endian host: bytes 03 00 at offset 0 give AreaNumber 3.
        /// </summary>
        [Localizable(false)]
        public SCPReplySrArea(byte[] bRawStatus)
        {
            try
            {
                this.AreaNumber = System.BitConverter.ToInt16(bRawStatus, INDEX_AREA_NUMBER);
                this.StatusMap = System.BitConverter.ToInt16(bRawStatus, INDEX_STATUS_MAP);
                // Example: bytes 0A 00 00 00 at offset 4 give a standard count of 10.
                this.StandardOccupancyCount = System.BitConverter.ToInt32(bRawStatus, INDEX_STANDARD_OCC_COUNT);
                this.SpecialOccupancyCount = System.BitConverter.ToInt32(bRawStatus, INDEX_SPECIAL_OCC_COUNT);
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        public override System.Data.SqlClient.SqlCommand
            CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            System.Data.SqlClient.SqlCommand retVal;

            retVal = new System.Data.SqlClient.SqlCommand(
                "ID_Status_412", connection);
            retVal.CommandType = System.Data.CommandType.StoredProcedure;

            // @Source_ID
            System.Data.SqlClient.SqlParameter paramSourceID =
                new System.Data.SqlClient.SqlParameter(
                    "@Source_ID", System.Data.SqlDbType.SmallInt);
            paramSourceID.SetShort(this.m_nAreaNumber);
            retVal.Parameters.Add(paramSourceID);

            return retVal;
        }

        public override void UpdateStatusIcon()
        {
            using (SqlConnection connection = new SqlConnection(
                AppContext.One.Settings.SystemDBConnStr))
            {
            }
        }
    }
}
