/*
 * Turns the fixed-layout binary identification reply from an SCP into typed properties and then
 * uses them to pick a display status. The parsing constructor reads every field from the byte
 * buffer at the offsets declared below, using BitConverter in the machine's byte order, and passes
 * the raw panel clock through the native GetScpLocalTime call to get a local clock. After
 * construction, UpdateStatusIcon turns the two SCP input states into a secure or alarm code and
 * asks a stored procedure for the matching icon id. RetrieveStatuses turns those same inputs into
 * status text, and Description and ToString render the parsed values for tracing.
 */
using System;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using System.Text;
using TelmeVan;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
    /// <summary>
    /// Class declaration for SCPReplyIDReport
    /// </summary>
    [Serializable]
    public class SCPReplyIDReport : SCPReplyStatusReportBase
    {
        // Private Constants Declaration for the indexes for the raw hex string array
        // Used to parse raw data into variables.
        private const int INDEX_DEVICE_ID = 0;
        /// <summary>
        /// Each offset is the previous one plus the width of the previous field: 2 bytes for Int16
        /// and 4 for Int32. For example, the serial number at 8 spans bytes 8 to 11, so the RAM
        /// size starts at 12.
        /// </summary>
        private const int INDEX_DEVICE_VERSION = 2;
        private const int INDEX_SOFTWARE_REV_MAJOR = 4;
        private const int INDEX_SOFTWARE_REV_MINOR = 6;
        private const int INDEX_SERIAL_NUM = 8;
        private const int INDEX_RAM_SIZE = 12;
        private const int INDEX_RAM_FREE = 16;
        private const int INDEX_CURRENT_CLOCK = 20;
        private const int INDEX_CARDDB_SIZE = 24;
        private const int INDEX_CARD_COUNT = 28;
        private const int INDEX_DIP_POWERUP = 32;
        /// <summary>
        /// The two DIP switch values are single bytes at 32 and 33, which is why the reported panel
        /// id begins at 34 rather than 36.
        /// </summary>
        private const int INDEX_DIP_CURRENT = 33;
        private const int INDEX_SCP_ID = 34;
        private const int INDEX_FIRMWARE = 36;
        private const int INDEX_SCP_INPUT1 = 38;
        private const int INDEX_SCP_INPUT2 = 40;
        /// <summary>
        /// Input 2 is read as an Int16 at 40, so bytes 42 and 43 are never read by this class
        /// before the asset size at 44.
        /// </summary>
        private const int INDEX_ASSETDB_SIZE = 44;
        private const int INDEX_ASSET_COUNT = 48;
        private const int INDEX_BIO1DB_SIZE = 52;
        private const int INDEX_BIO1_COUNT = 56;
        private const int INDEX_BIO2DB_SIZE = 60;
        private const int INDEX_BIO2_COUNT = 64;
        /// <summary>
        /// The OEM code is the last field read, 2 bytes at 68. The buffer therefore needs at least
        /// 70 bytes, or BitConverter throws in the constructor.
        /// </summary>
        private const int INDEX_OEM_CODE = 68;

        private const short STATUS_SECURE = 2;  // [!] Uses Scpc411 'ST_SECURE'
        private const short STATUS_ALARM = 3;   // [!] Uses Scpc411 'ST_ALARM'

        /// <summary>
        /// Declare private variables
        /// These are not initialized here. That is done instead in the Constructor.
        /// </summary>
        private short _nSCPID;
        /// <summary>
        /// These backing fields are filled once by the parsing constructor. After that only the
        /// property setters change them.
        /// </summary>
        private short m_nDeviceID;
        private short m_nDeviceVersion;
        private short m_nSoftwareRevisionMajor;
        private short m_nSoftwareRevisionMinor;
        private Int32 m_nSerialNumber;
        private Int32 m_nRAMSize;
        private Int32 m_nRAMFreeSpace;
        /// <summary>
        /// The panel clock holds the raw seconds count from the reply, interpreted from the Unix
        /// epoch with DateTimeKind.Utc.
        /// </summary>
        private DateTime m_dtPanelClock;
        /// <summary>
        /// The local clock is built the same way but from the value returned by GetScpLocalTime. It
        /// also carries DateTimeKind.Utc, even though it holds the converted time.
        /// </summary>
        private DateTime m_dtLocalClock;
        private Int32 m_nCardDatabaseSize;
        private Int32 m_nCardCount;
        private byte m_bDipSwitchPowerup;
        private byte m_bDipSwitchCurrent;
        private short _nReportedPanelID;
        private short m_nFirmwareAdvisory;
        private short m_nSCPInput1State;
        private short m_nSCPInput2State;
        private Int32 m_nAssetDatabaseSize;
        private Int32 m_nAssetCount;
        private Int32 m_nBiometric1DatabaseSize;
        private Int32 m_nBiometric1Count;
        private Int32 m_nBiometric2DatabaseSize;
        private Int32 m_nBiometric2Count;
        private short _nOEMCode;
        /// <summary>
        /// This field is set to true as the final step of parsing. Nothing in this class sets it to
        /// false.
        /// </summary>
        private bool _reportIsReliable;

        // Import the DLL for the SCP for getting the local clock.
        [DllImport("Scpd_Net.dll",
            EntryPoint = "GetScpLocalTime",
            CharSet = CharSet.Ansi,
            SetLastError = true,
            CallingConvention = CallingConvention.StdCall)]
        [System.ComponentModel.Localizable(false)]
        private static extern int GetScpLocalTime(short SCPNumber, int GMTStandardTime);

        /// <summary>
        /// SCP_ID is the number the caller passes to the constructor, not a value read from the
        /// reply. ReportedPanelID holds the panel's own id from offset 34.
        /// </summary>
        public short SCP_ID
        {
            get { return _nSCPID; }
            set { _nSCPID = value; }
        }

        [System.ComponentModel.Localizable(false)]
        public override string Description
        {
            get
            {
                // Each call stamps DateTime.Now as the received time, so two reads of Description
                // can differ. The CRLF breaks split the text into four lines of tab-separated
                // fields.
                return "\tSCP ID:" + SCP_ID.ToString() +
                    "\tDeviceID:" + DeviceID.ToString() +
                    "\tDeviceVersion:" + DeviceVersion.ToString() +
                    "\tSoftwareMajor:" + SoftwareRevisionMajor.ToString() +
                    "\tSoftwareMinor:" + SoftwareRevisionMinor.ToString() +
                    "\tRAM Size:" + RAMSize.ToString() +
                    "\tRAM Free Space:" + RAMFreeSpace.ToString() + "\r\n" +
                    "\tPanel Clock:" + PanelClock.ToString() + "\tLocal Clock:" + LocalClock.ToString() +
                    "\tReceived Time:" + DateTime.Now.ToString() + "\r\n" + "\tCardDBSize:" + CardDatabaseSize.ToString() +
                    "\tCardCount:" + CardCount.ToString() +
                    "\tDipPowerup:" + DIPSwitchPowerup.ToString() +
                    "\tDipCurrent:" + DIPSwitchCurrent.ToString() +
                    "\tReported Panel ID(318):" + ReportedPanelID.ToString() +
                    "\tFirmware Advisory:" + FirmwareAdvisory.ToString() +
                    "\tSCP Input 1:" + SCPInput1State.ToString() + "\r\n" +
                    "\tSCP Input 2:" + SCPInput2State.ToString() +
                    "\tAssetDBSize:" + AssetDatabaseSize.ToString() +
                    "\tAssetCount:" + AssetCount.ToString() +
                    "\tBio1Size:" + Biometric1DatabaseSize.ToString() +
                    "\tBio1Count:" + Biometric1Count.ToString() +
                    "\tBio2Size:" + Biometric2DatabaseSize.ToString() +
                    "\tBio2Count:" + Biometric2Count.ToString() +
                    "\tOEMCode:" + OEMCode.ToString() +
                    "\tReport is Reliable:" + ReportIsReliable.ToString();
            }
        }

        public short DeviceID
        {
            get { return m_nDeviceID; }
            set { m_nDeviceID = value; }
        }

        public short DeviceVersion
        {
            get { return m_nDeviceVersion; }
            set { m_nDeviceVersion = value; }
        }

        public short SoftwareRevisionMajor
        {
            get { return m_nSoftwareRevisionMajor; }
            set { m_nSoftwareRevisionMajor = value; }
        }

        public short SoftwareRevisionMinor
        {
            get { return m_nSoftwareRevisionMinor; }
            set { m_nSoftwareRevisionMinor = value; }
        }

        public Int32 SerialNumber
        {
            get { return m_nSerialNumber; }
            set { m_nSerialNumber = value; }
        }

        public Int32 RAMSize
        {
            get { return m_nRAMSize; }
            set { m_nRAMSize = value; }
        }

        public Int32 RAMFreeSpace
        {
            get { return m_nRAMFreeSpace; }
            set { m_nRAMFreeSpace = value; }
        }

        public DateTime PanelClock
        {
            get { return m_dtPanelClock; }
            set { m_dtPanelClock = value; }
        }

        public DateTime LocalClock
        {
            get { return m_dtLocalClock; }
            set { m_dtLocalClock = value; }
        }

        public Int32 CardDatabaseSize
        {
            get { return m_nCardDatabaseSize; }
            set { m_nCardDatabaseSize = value; }
        }

        public Int32 CardCount
        {
            get { return m_nCardCount; }
            set { m_nCardCount = value; }
        }

        public byte DIPSwitchPowerup
        {
            get { return m_bDipSwitchPowerup; }
            set { m_bDipSwitchPowerup = value; }
        }

        public byte DIPSwitchCurrent
        {
            get { return m_bDipSwitchCurrent; }
            set { m_bDipSwitchCurrent = value; }
        }

        /// <summary>
        /// ReportedPanelID comes from the Int16 at offset 34 and is never compared with SCP_ID
        /// here.
        /// </summary>
        public short ReportedPanelID
        {
            get { return _nReportedPanelID; }
            set { _nReportedPanelID = value; }
        }

        public short FirmwareAdvisory
        {
            get { return m_nFirmwareAdvisory; }
            set { m_nFirmwareAdvisory = value; }
        }

        /// <summary>
        /// Any value above zero on input 1 gives the alarm icon code in UpdateStatusIcon and the
        /// tamper-alarm text in RetrieveStatuses. Input 2 affects only the icon.
        /// </summary>
        public short SCPInput1State
        {
            get { return m_nSCPInput1State; }
            set { m_nSCPInput1State = value; }
        }

        public short SCPInput2State
        {
            get { return m_nSCPInput2State; }
            set { m_nSCPInput2State = value; }
        }

        public Int32 AssetDatabaseSize
        {
            get { return m_nAssetDatabaseSize; }
            set { m_nAssetDatabaseSize = value; }
        }

        public Int32 AssetCount
        {
            get { return m_nAssetCount; }
            set { m_nAssetCount = value; }
        }

        public Int32 Biometric1DatabaseSize
        {
            get { return m_nBiometric1DatabaseSize; }
            set { m_nBiometric1DatabaseSize = value; }
        }

        public Int32 Biometric1Count
        {
            get { return m_nBiometric1Count; }
            set { m_nBiometric1Count = value; }
        }

        public Int32 Biometric2DatabaseSize
        {
            get { return m_nBiometric2DatabaseSize; }
            set { m_nBiometric2DatabaseSize = value; }
        }

        public Int32 Biometric2Count
        {
            get { return m_nBiometric2Count; }
            set { m_nBiometric2Count = value; }
        }

        public short OEMCode
        {
            get { return _nOEMCode; }
            set { _nOEMCode = value; }
        }

        public bool ReportIsReliable
        {
            get { return _reportIsReliable; }
            set { _reportIsReliable = value; }
        }

        /// <summary>
        /// With a zero-filled 520-byte buffer, every numeric field parses as 0. The clock value 0
        /// skips the native call, so both clocks become 1970-01-01 UTC, and ReportIsReliable still
        /// ends up true.
        /// </summary>
        public SCPReplyIDReport()
            : this((short)0, new byte[520])
        {
        }

        /// <summary>
        /// SCPReplyIDReport
        /// Constructor. Constructs a new object from raw data, parsing the data into the class variables.
        /// </summary>
        /// <param name="bRawStatus">byte array</param>
        [System.ComponentModel.Localizable(false)]
        public SCPReplyIDReport(short SCP_Number, byte[] bRawStatus)
        {
            // Any exception, such as BitConverter failing on a null or too-short buffer, is
            // written to trace and rethrown. Because of that, a partly parsed object is never
            // returned.
            try
            {
                // These are variables that are used to determine the time.
                var dt = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);
                // t holds the panel clock as seconds since 1970-01-01 UTC, read from offset 20.
                Int32 t = 0;
                // This stays 0 when the panel clock is 0 or when the native call fails, which
                // makes LocalClock the epoch.
                Int32 nLocalTime = 0;

                // Get the local time from the information that was sent to us.
                t = BitConverter.ToInt32(bRawStatus, INDEX_CURRENT_CLOCK);
                // Any exception from the native call, including failure to load the DLL, is
                // swallowed here, so a missing local time never aborts parsing.
                try
                {
                    // The native function receives the SCP number and the raw seconds, and its int
                    // result is treated as seconds from the same epoch.
                    nLocalTime = (t == 0) ? (0) : GetScpLocalTime(SCP_Number, t);
                }
                catch { nLocalTime = 0; }

                // Set the properties from the raw data. Also operate on the data where necessary.
                SCP_ID = SCP_Number;
                DeviceID = BitConverter.ToInt16(bRawStatus, INDEX_DEVICE_ID);
                DeviceVersion = BitConverter.ToInt16(bRawStatus, INDEX_DEVICE_VERSION);
                SoftwareRevisionMajor = BitConverter.ToInt16(bRawStatus, INDEX_SOFTWARE_REV_MAJOR);
                SoftwareRevisionMinor = BitConverter.ToInt16(bRawStatus, INDEX_SOFTWARE_REV_MINOR);
                SerialNumber = BitConverter.ToInt32(bRawStatus, INDEX_SERIAL_NUM);
                RAMSize = BitConverter.ToInt32(bRawStatus, INDEX_RAM_SIZE);
                RAMFreeSpace = BitConverter.ToInt32(bRawStatus, INDEX_RAM_FREE);
                // For example, t = 86400 gives 1970-01-02 00:00:00 UTC. A negative t gives a time
                // before the epoch.
                PanelClock = dt.AddSeconds(t);
                LocalClock = dt.AddSeconds(nLocalTime);
                CardDatabaseSize = BitConverter.ToInt32(bRawStatus, INDEX_CARDDB_SIZE);
                CardCount = BitConverter.ToInt32(bRawStatus, INDEX_CARD_COUNT);
                // The DIP switch bytes are copied without conversion.
                DIPSwitchPowerup = bRawStatus[INDEX_DIP_POWERUP];
                DIPSwitchCurrent = bRawStatus[INDEX_DIP_CURRENT];
                ReportedPanelID = BitConverter.ToInt16(bRawStatus, INDEX_SCP_ID);
                FirmwareAdvisory = BitConverter.ToInt16(bRawStatus, INDEX_FIRMWARE);
                SCPInput1State = BitConverter.ToInt16(bRawStatus, INDEX_SCP_INPUT1);
                SCPInput2State = BitConverter.ToInt16(bRawStatus, INDEX_SCP_INPUT2);
                AssetDatabaseSize = BitConverter.ToInt32(bRawStatus, INDEX_ASSETDB_SIZE);
                AssetCount = BitConverter.ToInt32(bRawStatus, INDEX_ASSET_COUNT);
                Biometric1DatabaseSize = BitConverter.ToInt32(bRawStatus, INDEX_BIO1DB_SIZE);
                Biometric1Count = BitConverter.ToInt32(bRawStatus, INDEX_BIO1_COUNT);
                Biometric2DatabaseSize = BitConverter.ToInt32(bRawStatus, INDEX_BIO2DB_SIZE);
                Biometric2Count = BitConverter.ToInt32(bRawStatus, INDEX_BIO2_COUNT);
                OEMCode = BitConverter.ToInt16(bRawStatus, INDEX_OEM_CODE);
                // This line is reached only after every field above has been read without an
                // exception.
                ReportIsReliable = true;
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Only the procedure name and command type are set; no parameters are added. The caller
        /// owns the connection, including opening it, and must execute the command.
        /// </summary>
        public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // For this strategy we are calling a stored procedure for it to handle all the data.
            SqlCommand cmd = new SqlCommand(@"ID_Status_401", connection);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;

            return cmd;
        }

        public override void UpdateStatusIcon()
        {
            // Both branches below overwrite this initial 0, so 0 is never sent.
            short nStatusIcon = 0;

            // If anything is fishy, the status will change
            if (m_nSCPInput1State > 0 || m_nSCPInput2State > 0)
            {
                // there's a problem
                nStatusIcon = STATUS_ALARM;
            }
            else
            {
                // everything's cool
                nStatusIcon = STATUS_SECURE;
            }

            // Get an icon based on the current status strings 
            // See if we have an entry in the strings table for anything connected to this status
            // A code-determined status is passed in to get the icon id
            using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                // Each call opens its own connection from the system database connection string.
                // The using block disposes it once the icon id has been read.
                connection.Open();
                SqlCommand cmd = new SqlCommand(@"ID_StatusIconRead_4xx", connection);
                cmd.CommandType = System.Data.CommandType.StoredProcedure;

                // Parameters
                // StatusReportType_ID
                var parameter = new SqlParameter(@"@StatusReportType_ID", System.Data.SqlDbType.SmallInt);
                // The report type tells the procedure which status family to look in; here it is
                // the SCP id report.
                SqlParamHelper.SetShort(parameter, Convert.ToInt16(StatusReportType.ScpId));
                cmd.Parameters.Add(parameter);

                // CodeDeterminedStatus
                parameter = new SqlParameter(@"@CodeDeterminedStatus", System.Data.SqlDbType.SmallInt);
                SqlParamHelper.SetShort(parameter, nStatusIcon);
                cmd.Parameters.Add(parameter);

                // StatusIconId
                parameter = new SqlParameter(@"@StatusIconId", System.Data.SqlDbType.SmallInt);
                // Because this is an output parameter, its value is available only after
                // ExecuteNonQuery returns.
                parameter.Direction = System.Data.ParameterDirection.Output;
                cmd.Parameters.Add(parameter);

                // Execute
                cmd.ExecuteNonQuery();

                // At this point parameter refers to the @StatusIconId output. Its value is stored
                // on the inherited _databaseStatus, which is the state this method changes.
                _databaseStatus.StatusIcon = SqlParamHelper.GetShort(parameter.Value);
            }
        }

        [System.ComponentModel.Localizable(false)]
        public override string ToString()
        {
            // Writes one "Name:value" pair per line. Unlike Description, it includes SerialNumber
            // and has no received-time stamp.
            var str = new StringBuilder();
            str.Append("SCP_ID:" + SCP_ID.ToString() + Environment.NewLine);
            str.Append("DeviceID:" + DeviceID.ToString() + Environment.NewLine);
            str.Append("DeviceVersion:" + DeviceVersion.ToString() + Environment.NewLine);
            str.Append("SoftwareRevisionMajor:" + SoftwareRevisionMajor.ToString() +
                Environment.NewLine);
            str.Append("SoftwareRevisionMinor:" + SoftwareRevisionMinor.ToString() +
                Environment.NewLine);
            str.Append("SerialNumber:" + SerialNumber.ToString() + Environment.NewLine);
            str.Append("RAMSize:" + RAMSize.ToString() + Environment.NewLine);
            str.Append("RAMFreeSpace:" + RAMFreeSpace.ToString() + Environment.NewLine);
            str.Append("PanelClock:" + PanelClock.ToString() + Environment.NewLine);
            str.Append("LocalClock:" + LocalClock.ToString() + Environment.NewLine);
            str.Append("CardDatabaseSize:" + CardDatabaseSize.ToString() +
                Environment.NewLine);
            str.Append("CardCount:" + CardCount.ToString() + Environment.NewLine);
            str.Append("DIPSwitchPowerup:" + DIPSwitchPowerup.ToString() + Environment.NewLine);
            str.Append("DIPSwitchCurrent:" + DIPSwitchCurrent.ToString() +
                Environment.NewLine);
            str.Append("ReportedPanelID:" + ReportedPanelID.ToString() + Environment.NewLine);
            str.Append("FirmwareAdvisory:" + FirmwareAdvisory.ToString() +
                Environment.NewLine);
            str.Append("SCPInput1State:" + SCPInput1State.ToString() + Environment.NewLine);
            str.Append("SCPInput2State:" + SCPInput2State.ToString() +
                Environment.NewLine);
            str.Append("AssetDatabaseSize:" + AssetDatabaseSize.ToString() +
                Environment.NewLine);
            str.Append("AssetCount:" + AssetCount.ToString() + Environment.NewLine);
            str.Append("Biometric1DatabaseSize:" + Biometric1DatabaseSize.ToString() +
                Environment.NewLine);
            str.Append("Biometric1Count:" + Biometric1Count.ToString() +
                Environment.NewLine);
            str.Append("Biometric2DatabaseSize:" + Biometric2DatabaseSize.ToString() +
                Environment.NewLine);
            str.Append("Biometric2Count:" + Biometric2Count.ToString() +
                Environment.NewLine);
            // AppendLine adds Environment.NewLine, so the last two entries end with a line break
            // just like the earlier ones.
            str.AppendLine("OEMCode:" + OEMCode.ToString());
            str.AppendLine("ReportIsReliable:" + ReportIsReliable.ToString());

            return str.ToString();
        }

        public override void RetrieveStatuses(DatabaseIdStatus databaseStatus, out string statusOne,
            out string statusTwo)
        {
            // Both out values are assigned before any branch, as C# requires, and are then
            // replaced below.
            statusOne = string.Empty;
            statusTwo = string.Empty;

            // Status One
            statusOne = ResUI.StatusOnline;

            // Status Two
            if (m_nSCPInput1State > 0)
            {
                // Only input 1 decides the second status here, so a raised input 2 alone still
                // gives the secure text.
                statusTwo = ResUI.StatusTamperAlarm;
            }
            else
            {
                statusTwo = ResUI.StatusTamperSecure;
            }
        }
    }
}
