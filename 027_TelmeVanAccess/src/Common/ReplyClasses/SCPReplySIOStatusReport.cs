using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// The status report of an I/O board (reply type MercSCPReplySrSio): communication, power
    /// monitor and cabinet tamper states and the board's identity and firmware, the fields that
    /// TypeSIOComm carries. Raw layout, each field after the one before: SIO number (Int16), comm
    /// status (Int16), MSP1 driver (Int16), comm retries (Int16), power monitor (Int16), cabinet
    /// tamper (Int16), model (Byte), revision (Byte), serial number (Int32), then the extended
    /// info as Int16s: valid flag, hardware id, hardware revision, product id, product version,
    /// boot, loader and application firmware, OEM code, encryption config, encryption key status.
    /// </summary>
    [Serializable]
    public class SCPReplySIOStatusReport : SCPReplyStatusReportBase
    {
        public short SIONumber { get; set; }
        public short CommStatus { get; set; }
        public short MSP1Driver { get; set; }
        public short ComRetrys { get; set; }
        public short PowerMonitorStatus { get; set; }
        public short CabinetTamperStatus { get; set; }
        public byte SIOModel { get; set; }
        public byte Revision { get; set; }
        public int SerialNumber { get; set; }
        public short ExtendedInfoValid { get; set; }
        public short HardwareId { get; set; }
        public short HardwareRevision { get; set; }
        public short ProductId { get; set; }
        public short ProductVersion { get; set; }
        public short FirmwareBoot { get; set; }
        public short FirmwareLoader { get; set; }
        public short FirmwareApplication { get; set; }
        public short OemCode { get; set; }
        public short EncConfig { get; set; }
        public short EncKeyStatus { get; set; }

        /// <summary>The board's inputs, outputs and readers with their states, as the status service lists them (ID_Status_404_Inputs/_Outputs/_Readers).</summary>
        public List<DatabaseIdStatus> StatusReturnInputList { get; set; } = new List<DatabaseIdStatus>();
        public List<DatabaseIdStatus> StatusReturnOutputList { get; set; } = new List<DatabaseIdStatus>();
        public List<DatabaseIdStatus> StatusReturnReaderList { get; set; } = new List<DatabaseIdStatus>();

        public SCPReplySIOStatusReport()
        {
        }

        public SCPReplySIOStatusReport(byte[] baRawData)
        {
            try
            {
                int i = 0;
                Func<short> next = () => { short v = BitConverter.ToInt16(baRawData, i); i += 2; return v; };
                SIONumber = next();
                CommStatus = next();
                MSP1Driver = next();
                ComRetrys = next();
                PowerMonitorStatus = next();
                CabinetTamperStatus = next();
                SIOModel = baRawData[i++];
                Revision = baRawData[i++];
                SerialNumber = BitConverter.ToInt32(baRawData, i);
                i += 4;
                ExtendedInfoValid = next();
                HardwareId = next();
                HardwareRevision = next();
                ProductId = next();
                ProductVersion = next();
                FirmwareBoot = next();
                FirmwareLoader = next();
                FirmwareApplication = next();
                OemCode = next();
                EncConfig = next();
                EncKeyStatus = next();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        [System.ComponentModel.Localizable(false)]
        public override string Description
        {
            get
            {
                return "\tSIO Number:" + SIONumber + "\tComm Status:" + CommStatus +
                    "\tMSP1 Driver:" + MSP1Driver + "\tRetries:" + ComRetrys +
                    Environment.NewLine +
                    "\tPower Monitor:" + PowerMonitorStatus + "\tCabinet Tamper:" + CabinetTamperStatus +
                    "\tModel:" + SIOModel + "\tRevision:" + Revision + "\tSerial Number:" + SerialNumber;
            }
        }

        public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            var readStatusCmd = new SqlCommand("ID_Status_404", connection);
            readStatusCmd.CommandType = CommandType.StoredProcedure;
            return readStatusCmd;
        }

        public override void UpdateStatusIcon()
        {
            // Nothing asks a status report for its icons; like the driver and area reports, this one sets none.
        }
    }
}
