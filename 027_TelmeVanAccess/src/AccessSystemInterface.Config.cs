/*
 * Builds Mercury panel configuration commands for one SCP from the system database: reader, SIO
 * network, web services login, monitor point group, daylight saving, card format, holiday and card
 * records. Most builders open a connection and run the SqlCommand that SqlConfigCmd returns for a
 * query name and the panel. They map each result row's columns into a Mercury command struct, wrap
 * it in a MercuryCmd with a command type and a computer name, and add it to a MercuryCmdManager in
 * row order. The daylight saving builders pass commands to a caller-supplied delegate instead.
 * Builders with a try block trace exceptions and let the shared ExHandler choose between
 * rethrowing and returning a result.
 */
using System;
using System.Data.SqlClient;
using System.Deployment.Internal;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization.Json;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using System.Windows.Forms;
using Ionic.Zip;
using System.Runtime.CompilerServices;
using System.Net;
using System.Globalization;
using TelmeVan.Access.Common;
using TelmeVan.Common.Primitives;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Forms.Utilities;
using TelmeVan.Premisys;
using TelmeVan.Utilities;

namespace TelmeVan.Access {
    /// <summary>
    /// Access specific methods of the system interface object are encapsulated in this class.
    /// </summary>
    public partial class AccessSystemInterface : MarshalByRefObject {
        #region Configuration Methods

        /// <summary>
        /// Builds an Access Control Reader Configuration command.
        /// </summary>
        /// <param name="Panel">SCP to which the command will be sent.</param>
        /// <param name="cmdMgr">Command manager to which the command will be added.</param>
        /// <returns>true if the command is successfully built, false otherwise.</returns>
        private bool AccessControlReaderConfig(int Panel, MercuryCmdManager cmdMgr) {
            // Set to true inside the row loop, so the method returns false when the query yields
            // no rows. Once a row has produced a command it returns true, even if a later row
            // throws and the handler swallows the exception. Commands from earlier rows stay in
            // cmdMgr either way.
            bool success = false;
            try {
                // Each builder opens its own connection from the shared settings string, and the
                // using block closes it on every exit path, including the catch below.
                using(SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr)) {
                    // The command from SqlConfigCmd gets its connection here, and the connection
                    // must be open before ExecuteReader or that call throws
                    // InvalidOperationException.
                    SqlCommand cmd = SqlConfigCmd("ID_Command_115", Panel);
                    cmd.Connection = cn; // Associate command with the connection
                    // Open the connection to execute ExecuteReader
                    cn.Open();
                    using(SqlDataReader rdr = cmd.ExecuteReader()) {
                        if(rdr.HasRows) {
                            // Each row becomes one reader configuration command, queued in the
                            // order the query returns rows.
                            while(rdr.Read()) {
                                MERC_CMD_ACR mercAcr = new MERC_CMD_ACR();
                                // LastModified is always zero and is not read from the row.
                                mercAcr.LastModified = 0;
                                // Column names must match the query's result set exactly, because
                                // the SqlDataReader name indexer throws IndexOutOfRangeException
                                // for an unknown column.
                                mercAcr.SCP_Number = SqlParamHelper.GetShort(rdr["SCP_ID"]);
                                mercAcr.AccessControlReaderNumber =
                                    SqlParamHelper.GetShort(rdr["Mercury_ACR_Index"]);
                                mercAcr.AccessConfig = SqlParamHelper.GetShort(rdr["Reader_Cfg_ID"]);
                                // The pair reader number comes from a different column depending
                                // on the mode. SGL and dual-latch take
                                // ElevAccessLevelStandardOverride, and every other Reader_Cfg_ID,
                                // including values outside the enum, takes Mercury_Pair_ACR_Index.
                                switch((AccessReaderConfigModes)mercAcr.AccessConfig) {
                                    case AccessReaderConfigModes.AccessReaderConfigModeSGL:
                                    case AccessReaderConfigModes.AccessReaderConfigModeDualLatch:
                                        mercAcr.PairACRNumber = SqlParamHelper.GetShort(rdr["ElevAccessLevelStandardOverride"]); break;
                                    default:
                                        mercAcr.PairACRNumber =
                                            SqlParamHelper.GetShort(rdr["Mercury_Pair_ACR_Index"]); break;
                                }
                                mercAcr.ReaderSIONumber = SqlParamHelper.GetShort(rdr["Mercury_Reader_SIO_Index"]);
                                mercAcr.ReaderPointNumber = SqlParamHelper.GetShort(rdr["Mercury_Reader_Index"]);
                                mercAcr.StrikeSIONumber = SqlParamHelper.GetShort(rdr["Mercury_Strike_SIO_Index"]);
                                mercAcr.StrikePointNumber = SqlParamHelper.GetShort(rdr["Mercury_Strike_Index"]);
                                mercAcr.StrikeMinTime = SqlParamHelper.GetShort(rdr["Strike_Min_Time"]);
                                mercAcr.StrikeMaxTime = SqlParamHelper.GetShort(rdr["Strike_Max_Time"]);
                                mercAcr.StrikeMode = SqlParamHelper.GetShort(rdr["StrikeMode_ID"]);
                                mercAcr.DoorContactSIO = SqlParamHelper.GetShort(rdr["Mercury_Door_SIO_Index"]);
                                mercAcr.DoorContactPointNumber =
                                    SqlParamHelper.GetShort(rdr["Mercury_Door_Input_Index"]);
                                mercAcr.DelayToClose = SqlParamHelper.GetShort(rdr["Door_Hold_Open_Time"]);
                                mercAcr.RequestToExit0_SIO = SqlParamHelper.GetShort(rdr["Mercury_REX0_SIO_Index"]);
                                mercAcr.RequestToExit0_PointNumber =
                                    SqlParamHelper.GetShort(rdr["Mercury_REX0_Input_Index"]);
                                mercAcr.RequestToExit1_SIO = SqlParamHelper.GetShort(rdr["Mercury_REX1_SIO_Index"]);
                                mercAcr.RequestToExit1_PointNumber =
                                    SqlParamHelper.GetShort(rdr["Mercury_REX1_Input_Index"]);
                                // The request-to-exit mask always has two entries: the first from
                                // RexTimeZoneMask and the second from RexTimeZoneMaskLast.
                                mercAcr.RequestToExitTimeZoneMask = new short[2];
                                mercAcr.RequestToExitTimeZoneMask[0] = SqlParamHelper.GetShort(rdr["RexTimeZoneMask"]);
                                mercAcr.RequestToExitTimeZoneMask[1] =
                                    SqlParamHelper.GetShort(rdr["RexTimeZoneMaskLast"]);
                                mercAcr.AltReaderSIO = SqlParamHelper.GetShort(rdr["Mercury_Alt_Reader_SIO_Index"]);
                                mercAcr.AltReaderPointNumber =
                                    SqlParamHelper.GetShort(rdr["Mercury_Alt_Reader_Index"]);
                                mercAcr.AltReaderSpecification = SqlParamHelper.GetShort(rdr["Alt_Reader_Cfg_ID"]);
                                mercAcr.CardDataFormatTableMask = SqlParamHelper.GetShort(rdr["CDFormatFlag"]);
                                mercAcr.AntipassbackMode = SqlParamHelper.GetShort(rdr["Anti_Passback_Mode_ID"]);
                                mercAcr.AreaNumberIn = SqlParamHelper.GetShort(rdr["Mercury_Antipassback_In_Index"]);
                                mercAcr.AreaNumberTo = SqlParamHelper.GetShort(rdr["Mercury_Antipassback_To_Index"]);
                                // The struct's Spare field carries the ReaderFlags column.
                                mercAcr.Spare = SqlParamHelper.GetShort(rdr["ReaderFlags"]);
                                // AccessControlFlags is tested again after this reader's command
                                // is queued, to decide whether a trigger-mode command follows.
                                mercAcr.AccessControlFlags = SqlParamHelper.GetShort(rdr["AcrControlFlags"]);

                                mercAcr.OfflineMode = SqlParamHelper.GetShort(rdr["Offline_Mode_ID"]);
                                mercAcr.DefaultMode = SqlParamHelper.GetShort(rdr["Default_Mode_ID"]);
                                mercAcr.DefaultLEDMode = SqlParamHelper.GetShort(rdr["LEDMode_ID"]);
                                mercAcr.PreAlarm = SqlParamHelper.GetShort(rdr["Pre_Held_Open_Alarm"]);
                                mercAcr.AntipassbackDelay = SqlParamHelper.GetShort(rdr["Anti_Passback_Delay"]);
                                mercAcr.ADAStrikeTime = SqlParamHelper.GetShort(rdr["ADA_Door_Strike_Time"]);
                                mercAcr.ADAHeldOpenTime = SqlParamHelper.GetShort(rdr["ADA_Door_Hold_Open_Time"]);

                                mercAcr.StrikeFollowerPulse = SqlParamHelper.GetShort(rdr["StrikeFollowerPulse"]);
                                mercAcr.StrikeFollowerDelay = SqlParamHelper.GetShort(rdr["StrikeFollowerDelay"]);

                                // Only the extended feature type comes from the row. The IPB
                                // override block is always set to fixed values on the next line:
                                // both SIO fields -1 and the number, long-press and output number
                                // fields 0.
                                mercAcr.nExtFeatureType = SqlParamHelper.GetShort(rdr["ExtFeatureType"]);
                                mercAcr.uExtFeatureInfo.sIPBoverrides = new IPBoverrides { iIPB_sio = -1, iIPB_number = 0, iIPB_long_press = 0, iIPB_out_sio = -1, iIPB_out_num = 0 };
                                // The computer name is taken per row and travels with the command;
                                // the trigger-mode command below reuses it.
                                string computerName = SqlParamHelper.GetString(rdr["ComputerName"]);
                                MercuryCmd cmd2Scheduler = new MercuryCmd(Panel, MercuryCfgCmnd.MercCmdAcr, mercAcr, computerName);

                                // Add the command to the list
                                cmdMgr.Add(cmd2Scheduler);

                                // Need to check for trigger mode - if set, must send additional command
                                if (Convert.ToInt16(mercAcr.AccessControlFlags & Convert.ToInt16(AccessReaderControlFlags.TriggerMode)) == Convert.ToInt16(AccessReaderControlFlags.TriggerMode)) {
                                    // Reached only when all bits of TriggerMode are set in
                                    // AccessControlFlags, meaning the masked value equals the
                                    // flag. The mode command is added right after its reader's
                                    // configuration, so in cmdMgr it always follows that reader.
                                    MERC_CMD_ACR_MODE setMode = new MERC_CMD_ACR_MODE();
                                    setMode.SCP_Number = mercAcr.SCP_Number;
                                    setMode.ACRNumber = mercAcr.AccessControlReaderNumber;
                                    // ACRMode is the Set_ACRFMODETRIG_Flag value. The SCP and
                                    // reader numbers are copied from the configuration just built,
                                    // and the MercuryCmd panel argument comes from
                                    // setMode.SCP_Number, not from Panel.
                                    setMode.ACRMode = Convert.ToInt16(AccessReaderModes.Set_ACRFMODETRIG_Flag);
                                    MercuryCmd cmd2Scheduler1 = new MercuryCmd((int)setMode.SCP_Number,
                                        MercuryCfgCmnd.SetAccessReaderMode, setMode, computerName);

                                    cmdMgr.Add(cmd2Scheduler1);
                                }

                                success = true;
                            }
                        }
                    }
                }
            } catch(Exception ex) {
                // Every failure is traced first. ExHandler.Handle then decides: true rethrows
                // through throw;, which keeps the original stack, and false swallows the exception
                // so the method returns whatever success holds at that point.
                ex.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
            return success;
        }

        /// <summary>
        /// Builds an SIO Network Configuration command.
        /// </summary>
        /// <param name="Panel">SCP to which the command will be sent.</param>
        /// <param name="sio">SIO the command will address.</param>
        /// <param name="cmdMgr">Command manager to which the command will be added.</param>
        /// <param name="IsWiQGateway">true if the SIO is a WiQ gateway.</param>
        /// <returns>true if the command is successfully built, false otherwise.</returns>
        private static bool SIONetworkConfig(int Panel, short sio, MercuryCmdManager cmdMgr, bool IsWiQGateway) {
            // True whenever the lookup finishes, even when no row matches and nothing is queued.
            // False comes only from a swallowed exception.
            bool success = false;
            try {
                // Uses the typed data context instead of SqlConfigCmd. The (short) cast of Panel
                // truncates values outside the short range unless checked arithmetic is enabled.
                using(PremisysDataContext dapi = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr)) {
                    // Only the first result row is used; any further rows for the same panel and
                    // SIO are ignored.
                    ID_Command_128Result sioConfig = dapi.ID_Command_128((short)Panel, sio).FirstOrDefault();

                    if (sioConfig != null)
                    {
                        // IpAddr and MacAddr become empty strings when the stored value is null,
                        // and are otherwise formatted through IPAddress and MACAddress. For a WiQ
                        // gateway, nMode is forced to WiQdynamic whatever AddressingMode holds.
                        MERC_CMD_SIO_NETWORK sioNetwork = new MERC_CMD_SIO_NETWORK {
                            SCPNumber = SqlParamHelper.GetShort(sioConfig.SCP_ID),
                            SIONumber = SqlParamHelper.GetShort(sioConfig.Mercury_SIO_Index),
                            IpAddr = sioConfig.IpAddress.HasValue ? new IPAddress(sioConfig.IpAddress.Value).ToString() : string.Empty,
                            MacAddr = sioConfig.MacAddress.HasValue ? new MACAddress(sioConfig.MacAddress).ToString() : string.Empty,
                            nMode =  IsWiQGateway ? (short)WiQMode.WiQdynamic : sioConfig.AddressingMode,
                        };

                        // cHostname is assigned only for gateways; other SIOs keep the struct's
                        // default value.
                        if (IsWiQGateway)
                        {
                            // For Gateway, replace hostname with label's mac address
                            sioNetwork.cHostname = sioConfig.WiQMacAddress;
                        }

                        // The computer name comes from the same result row and goes into the
                        // MercuryCmd with the SIO network command type.
                        string computerName = SqlParamHelper.GetString(sioConfig.ComputerName);
                        MercuryCmd cmd2Scheduler = new MercuryCmd(Panel, MercuryCfgCmnd.Sio_Network, sioNetwork, computerName);

                        // Add the command to the list
                        cmdMgr.Add(cmd2Scheduler);
                    }

                    success = true;
                }
            } catch(Exception ex) {
                ex.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
            return success;
        }

        /// <summary>
        /// Builds a Web Services Login Configuration command.
        /// </summary>
        /// <param name="Panel">SCP to which the command will be sent.</param>
        /// <param name="cmdManager">Command manager to which the command will be added.</param>
        /// <returns>true if the command is successfully built, false otherwise.</returns>
        private static bool WebServicesLoginConfig(int Panel, MercuryCmdManager cmdManager) {
            // Set per row as in the reader builder: false when the query returns no rows, true
            // once any row has queued a login command.
            bool success = false;
            try {
                using(SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr)) {
                    SqlCommand cmd = SqlConfigCmd("ID_Command_2250", Panel);
                    cmd.Connection = cn; // Associate command with the connection
                    // Open the connection to execute ExecuteReader 
                    cn.Open();
                    using(SqlDataReader rdr = cmd.ExecuteReader()) {
                        if(rdr.HasRows) {
                            while(rdr.Read()) {
                                MERC_CMD_WEB_SERVICES_LOGIN_CONFIG mercLogin = new MERC_CMD_WEB_SERVICES_LOGIN_CONFIG();
                                mercLogin.SCPNumber = SqlParamHelper.GetShort(rdr["SCP_ID"]);
                                // LoginNumber and LoginType are fixed constants, not values from
                                // the row.
                                mercLogin.LoginNumber = 11;
                                mercLogin.LoginType = 5;
                                mercLogin.LoginName = SqlParamHelper.GetString(rdr["Overwatch_Username"]);
                                // The password is stored as base64 ciphertext with a separate
                                // base64 vector. MicrosoftDataProtectionAPIHelper.DecryptToString
                                // turns the pair into the plaintext the command carries. If
                                // decryption throws, no command is queued for that row and the
                                // catch below handles the exception.
                                string passwordEncryptedBase64 = SqlParamHelper.GetString(rdr["Overwatch_Password"]);
                                string encryptionVectorBase64 = SqlParamHelper.GetString(rdr["Overwatch_Password_Vector"]);
                                mercLogin.LoginPassword = MicrosoftDataProtectionAPIHelper.DecryptToString(passwordEncryptedBase64, encryptionVectorBase64);
                                string serverAddress = SqlParamHelper.GetString(rdr["CommString"]);
                                // BrokerAddress is a fixed literal ending in an explicit null
                                // character, not a value from the row.
                                mercLogin.BrokerAddress = "127.0.0.1\0";
                                mercLogin.Port = SqlParamHelper.GetShort(rdr["Overwatch_MQTT_Port"]);
                                // Flags always marks the backup as inactive.
                                mercLogin.Flags = (short)Constants.MercWebServicesLoginFlags.WebServicesLoginFlagBackupInactive;
                                string computerName = SqlParamHelper.GetString(rdr["ComputerName"]);
                                MercuryCmd cmd2Scheduler =
                                    new MercuryCmd(Panel, MercuryCfgCmnd.MercCmdWebServicesLogin, mercLogin, computerName);
                                cmdManager.Add(cmd2Scheduler);
                                success = true;
                            }
                        }
                    }

                }

            } catch(Exception ex) {
                ex.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
            return success;
        }

        /// <summary>
        /// Builds a Monitor Point Group Configuration command.
        /// </summary>
        /// <param name="Panel">SCP to which the command will be sent.</param>
        /// <param name="cmdMgr">Command manager to which the command will be added.</param>
        /// <returns>true if the command is successfully built, false otherwise.</returns>
        private bool MonitorPointGroupConfig(int Panel, MercuryCmdManager cmdMgr) {
            // Set only after the loop and only when rows exist, so a panel with no monitor point
            // groups returns false.
            bool success = false;
            try {
                using(SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr)) {
                    SqlCommand cmd = SqlConfigCmd("ID_Command_120", Panel);
                    cmd.Connection = cn; // Associate command with the connection
                    // Open the connection to execute ExecuteReader 
                    cn.Open();
                    using(SqlDataReader rdr = cmd.ExecuteReader()) {
                        if(rdr.HasRows) {
                            while(rdr.Read()) {
                                MERC_CMD_MONITOR_POINT_GROUP mercMpg = new MERC_CMD_MONITOR_POINT_GROUP();
                                mercMpg.LastModified = 0;
                                mercMpg.SCP_Number = SqlParamHelper.GetShort(rdr["SCP_ID"]);
                                mercMpg.MonitorPointGroupNumber = SqlParamHelper.GetShort(rdr["Mercury_MPG_Index"]);
                                // The point count comes from its own column, while the list is
                                // always sized 256 whatever the count.
                                mercMpg.MonitorPointCount = SqlParamHelper.GetShort(rdr["MonitorPointGroupPointCount"]);

                                // The 256-byte buffer allocated here is replaced by the column's
                                // own array on the cast below. A DBNull column makes that cast
                                // throw InvalidCastException, which goes to the handler.
                                byte[] MonitorPointListArray = new byte[256];
                                // MonitorPointList is always 256 shorts; ByteArrayToShortArray
                                // converts the column bytes into it.
                                mercMpg.MonitorPointList = new short[256];
                                MonitorPointListArray = (Byte[])(rdr["MonitorPointGroupArray"]);
                                ByteArrayToShortArray(MonitorPointListArray, mercMpg.MonitorPointList);

                                string computerName = SqlParamHelper.GetString(rdr["ComputerName"]);
                                MercuryCmd cmd2Scheduler =
                                    new MercuryCmd(Panel, MercuryCfgCmnd.MonitorPointGroup, mercMpg, computerName);

                                // Add the command to the list
                                cmdMgr.Add(cmd2Scheduler);
                            }
                            // Reached once every row has been queued; an exception in any row
                            // skips this assignment.
                            success = true;
                        }
                    }

                }

            } catch(Exception ex) {
                ex.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
            return success;
        }


        /// <summary>
        /// Resolves the panel's time zone from its SCP record, then queues yearly daylight saving
        /// commands from the current year through addCommandAction. Returns true once the overloads
        /// finish; false only when the handler swallows an exception.
        /// </summary>
        private bool DaylightSavingsTimeConfig(int panel, Action<MercuryCmd> addCommandAction)
        {
            var result = false;
            try
            {
                // find out the timezone of my panel
                string tzr;
                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // FirstOrDefault yields null when no SCP has this ID or its TimeZoneRegionId
                    // is null; in both cases the next line uses the local zone's id.
                    tzr = (from scps in ctx.SCPs where scps.SCP_ID == panel select scps.TimeZoneRegionId).FirstOrDefault();
                }
                // FindSystemTimeZoneById throws TimeZoneNotFoundException for an id this machine
                // does not know. That exception goes to the catch below.
                var tz = TimeZoneInfo.FindSystemTimeZoneById(tzr ?? TimeZoneInfo.Local.Id);

                // default to the system's timezone if nothing was found
                TimeZoneInfo timeZone = tz ?? TimeZoneInfo.Local;

                // get the current year
                int currentYear = DateTime.Now.Year;

                ////to prevent timeouts only configure 5 years at a time
                DaylightSavingsTimeConfig(panel, addCommandAction, timeZone, currentYear, 5);
                // Set only after the overload chain returns; zones without daylight saving also
                // reach here and return true with nothing queued.
                result = true;
            }
            catch (Exception ex)
            {
                // Traced first, then ExHandler.Handle chooses between rethrowing and a false
                // result.
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) { throw; }
            }

            return result;
        }

        /// <summary>
        /// Zones without daylight saving queue nothing, and the panel's service computer is then
        /// never looked up. Otherwise GetPanelServiceComputer supplies the computer name every
        /// yearly command carries.
        /// </summary>
        private void DaylightSavingsTimeConfig(int panel, Action<MercuryCmd> addCommandAction, TimeZoneInfo timeZone, int startingYear, int commandCount)
        {
            // SupportsDaylightSavingTime is checked before any database access by
            // GetPanelServiceComputer.
            if (!timeZone.SupportsDaylightSavingTime) { return; }

            string computerName;
            // The out value is used as given and is not checked before being passed on.
            GetPanelServiceComputer(panel, out computerName);
            DaylightSavingsTimeConfig(panel, addCommandAction, timeZone, startingYear, commandCount, computerName);
        }

        /// <summary>
        /// Queues one SetDaylightSavings command per year, starting at startingYear and running for
        /// commandCount years in ascending order, through addCommandAction. It takes the computer
        /// name as an argument and does no database access of its own. A commandCount of zero or
        /// less queues nothing.
        /// </summary>
        public static void DaylightSavingsTimeConfig(int panel, Action<MercuryCmd> addCommandAction, TimeZoneInfo timeZone, int startingYear, int commandCount, string sComputerName)
        {
            // The current culture is passed to the helper that computes the transition times.
            CultureInfo ciFormat = CultureInfo.CurrentCulture;

           

            // Covers years startingYear to startingYear + commandCount - 1; commandCount 5 gives
            // five iterations unless the cap below stops it first.
            for (int year = startingYear; year < startingYear + commandCount; year++)
            {
                // No year after 2029 is ever sent: the loop stops at the first such year. With
                // commandCount 5 and startingYear two below that cap, three commands are queued; a
                // startingYear above it queues none.
                if (2029 < year) { break; }

                // build the start and end times with the day light savings change times
                DaylightTime daylightTimes = DateTimeHelper.GetDaylightSavingsTimes(year, timeZone, ciFormat);
                // The end time is moved back by Delta: with a one-hour Delta, an End of 02:00
                // becomes 01:00 on the same day. Start is sent unchanged.
                var endTime = daylightTimes.End - daylightTimes.Delta;
                // Every component is cast to short, and StartYear and EndYear come from the
                // DateTime values themselves, not from the loop variable.
                var mercDst = new MERC_CMD_SCP_DAYLIGHT
                {
                    SCP_Number = (short)panel,
                    StartYear = (short)daylightTimes.Start.Year,
                    StartMonth = (short)daylightTimes.Start.Month,
                    StartDay = (short)daylightTimes.Start.Day,
                    StartHour = (short)daylightTimes.Start.Hour,
                    StartMinute = (short)daylightTimes.Start.Minute,
                    StartSecond = (short)daylightTimes.Start.Second,
                    EndYear = (short)endTime.Year,
                    EndMonth = (short)endTime.Month,
                    EndDay = (short)endTime.Day,
                    EndHour = (short)endTime.Hour,
                    EndMinute = (short)endTime.Minute,
                    EndSecond = (short)endTime.Second
                };

                // add the configuration to the scheduler
                var cmd2Scheduler = new MercuryCmd(panel, MercuryCfgCmnd.SetDaylightSavings, mercDst, sComputerName, "Daylight Savings Time Command(1116)");
                // The delegate decides where each command goes; the first overload passes its
                // caller's delegate through unchanged.
                addCommandAction(cmd2Scheduler);
            }
        }

        /// <summary>
        /// Builds a Card Format Configuration command.
        /// </summary>
        /// <param name="Panel">SCP to which the command will be sent.</param>
        /// <param name="cmdMgr">Command manager to which the command will be added.</param>
        /// <returns>true if the command is successfully built, false otherwise.</returns>
        private bool CardFormatConfig(int Panel, MercuryCmdManager cmdMgr) {
            // Set after the loop only when rows exist, so a panel without card formats returns
            // false.
            bool success = false;
            try {
                using(SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr)) {
                    SqlCommand cmd = SqlConfigCmd("ID_Command_1102", Panel);
                    cmd.Connection = cn; // Associate command with the connection
                    // Open the connection to execute ExecuteReader 
                    cn.Open();
                    using(SqlDataReader rdr = cmd.ExecuteReader()) {
                        if(rdr.HasRows) {
                            while(rdr.Read()) {
                                // Both sub-format structs are created for every row, but only the
                                // one matching Function_ID is serialized into CardFormatArg.
                                MERC_CMD_CARDFORMAT mercCardFormat = new MERC_CMD_CARDFORMAT();
                                MERC_CF_ABA_MAGSTRIPE mercABA = new MERC_CF_ABA_MAGSTRIPE();
                                MERC_CF_WIEGAND mercWieg = new MERC_CF_WIEGAND();
                                mercCardFormat.SCP_Number = SqlParamHelper.GetShort(rdr["SCP_ID"]);
                                mercCardFormat.TableNumber =
                                    SqlParamHelper.GetShort(rdr["Mercury_CardFormat_Index"]);
                                // FacilityCode and CardNumberOffset are read as ints, unlike the
                                // short fields around them.
                                mercCardFormat.FacilityCode = SqlParamHelper.GetInt(rdr["FacilityCode"]);
                                mercCardFormat.CardNumberOffset = SqlParamHelper.GetInt(rdr["CardholderIDOffset"]);
                                mercCardFormat.CardFormatFunction = SqlParamHelper.GetShort(rdr["Function_ID"]);
                                // The generic columns Value8 onward mean different fields
                                // depending on Function_ID.
                                switch((CardFormats)mercCardFormat.CardFormatFunction) {
                                    // The Wiegand layout reads Value8 to Value19.
                                    case CardFormats.Wiegand:
                                        mercWieg.Flags = SqlParamHelper.GetShort(rdr["Value8"]);
                                        mercWieg.Bits = SqlParamHelper.GetShort(rdr["Value9"]);
                                        mercWieg.ParityEvenLength = SqlParamHelper.GetShort(rdr["Value10"]);
                                        mercWieg.ParityEvenLocation = SqlParamHelper.GetShort(rdr["Value11"]);
                                        mercWieg.ParityOddLength = SqlParamHelper.GetShort(rdr["Value12"]);
                                        mercWieg.ParityOddLocation = SqlParamHelper.GetShort(rdr["Value13"]);
                                        // A FacilityCode of -1 sets the facility code length and
                                        // location to zero, and Value14 and Value15 are not read.
                                        if(mercCardFormat.FacilityCode != -1) {
                                            mercWieg.FacilityCodeLength = SqlParamHelper.GetShort(rdr["Value14"]);
                                            mercWieg.FacilityCodeLocation = SqlParamHelper.GetShort(rdr["Value15"]);
                                        } else {
                                            mercWieg.FacilityCodeLength = 0;
                                            mercWieg.FacilityCodeLocation = 0;
                                        }
                                        mercWieg.CardNumberLength = SqlParamHelper.GetShort(rdr["Value16"]);
                                        mercWieg.CardNumberLocation = SqlParamHelper.GetShort(rdr["Value17"]);
                                        mercWieg.IssueCodeLength = SqlParamHelper.GetShort(rdr["Value18"]);
                                        mercWieg.IssueCodeLocation = SqlParamHelper.GetShort(rdr["Value19"]);
                                        // A CardNumberLength above 63 adds MCFFLAG_BIGLONG to the
                                        // flags from Value8 using OR, so other bits are kept. A
                                        // length of 64 sets it; 63 does not.
                                        if(mercWieg.CardNumberLength > 63)
                                            mercWieg.Flags = (short)(mercWieg.Flags | (short)Constants.MercCardFormatFlags.MCFFLAG_BIGLONG);
                                        // ToByteArray serializes the filled Wiegand struct into
                                        // the command's byte argument.
                                        mercCardFormat.CardFormatArg = mercWieg.ToByteArray(); break;
                                    // The ABA layout reads Value8 to Value16 and always uses the
                                    // stored facility code fields, with no check on FacilityCode.
                                    case CardFormats.ABAMagstripe:
                                        mercABA.Flags = SqlParamHelper.GetShort(rdr["Value8"]);
                                        mercABA.MinimumDigits = SqlParamHelper.GetShort(rdr["Value9"]);
                                        mercABA.MaximumDigits = SqlParamHelper.GetShort(rdr["Value10"]);
                                        mercABA.FacilityCodeLength = SqlParamHelper.GetShort(rdr["Value11"]);
                                        mercABA.FacilityCodeLocation = SqlParamHelper.GetShort(rdr["Value12"]);
                                        mercABA.CardNumberLength = SqlParamHelper.GetShort(rdr["Value13"]);
                                        mercABA.CardNumberLocation = SqlParamHelper.GetShort(rdr["Value14"]);
                                        mercABA.IssueCodeLength = SqlParamHelper.GetShort(rdr["Value15"]);
                                        mercABA.IssueCodeLocation = SqlParamHelper.GetShort(rdr["Value16"]);
                                        mercCardFormat.CardFormatArg = mercABA.ToByteArray(); break;
                                    // Any other Function_ID sends a 24-byte all-zero argument.
                                    default: mercCardFormat.CardFormatArg = new byte[24]; break;
                                }
                                // The computer name is taken per row, as in the other row-driven
                                // builders.
                                string computerName = SqlParamHelper.GetString(rdr["ComputerName"]);
                                MercuryCmd cmd2Scheduler =
                                    new MercuryCmd(Panel, MercuryCfgCmnd.MercCmdCardFormat, mercCardFormat, computerName);

                                // Add the command to the list
                                cmdMgr.Add(cmd2Scheduler);
                            }
                            success = true;
                        }
                    }

                }

            } catch(Exception ex) {
                ex.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
            return success;
        }

        /// <summary>
        /// Builds a Holiday Configuration command.
        /// </summary>
        /// <param name="panel">SCP to which the command will be sent.</param>
        /// <param name="cmdMgr">Command manager to which the command will be added.</param>
        /// <returns>true if the command is successfully built, false otherwise.</returns>
        private bool HolidayConfig(int panel, MercuryCmdManager cmdMgr) {
            // Returns true only when the query yields rows. The leading Year 0 command is queued
            // whatever the result.
            bool success = false;
            try {
                string computerName;
                // The computer name is looked up once for the panel, not read from each row, and
                // is shared by the leading command and every holiday.
                GetPanelServiceComputer(panel, out computerName);
                // A holiday command with only SCP_Number and Year 0 set is queued before any
                // database holiday, so it always comes first for this panel in cmdMgr, even if the
                // query later fails or returns no rows.
                var erasedHolidayYear = new MERC_CMD_HOLIDAY {
                    SCP_Number = Convert.ToInt16(panel),
                    Year = 0
                };

                var erase2Scheduler = new MercuryCmd(panel, MercuryCfgCmnd.MercCmdHoliday, erasedHolidayYear, computerName);
                cmdMgr.Add(erase2Scheduler);

                using(SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr)) {
                    SqlCommand cmd = SqlConfigCmd("ID_Command_1104", panel);
                    cmd.Connection = cn; // Associate command with the connection
                    // Open the connection to execute ExecuteReader 
                    cn.Open();
                    using(SqlDataReader rdr = cmd.ExecuteReader()) {
                        if(rdr.HasRows) {
                            while(rdr.Read()) {
                                MERC_CMD_HOLIDAY mercHoliday = new MERC_CMD_HOLIDAY();
                                mercHoliday.SCP_Number = SqlParamHelper.GetShort(rdr["SCP_ID"]);
                                // HolidayNumber is -1 for every row; it is never taken from the
                                // database.
                                mercHoliday.HolidayNumber = -1;
                                mercHoliday.Year = SqlParamHelper.GetShort(rdr["Holiday_Year"]);
                                mercHoliday.Month = SqlParamHelper.GetShort(rdr["Holiday_Month"]);
                                mercHoliday.Day = SqlParamHelper.GetShort(rdr["Holiday_Day"]);
                                // Extend comes from Duration and TypeMask from DayMask.
                                mercHoliday.Extend = SqlParamHelper.GetShort(rdr["Duration"]);
                                mercHoliday.TypeMask = SqlParamHelper.GetShort(rdr["DayMask"]);

                                var cmd2Scheduler = new MercuryCmd(panel, MercuryCfgCmnd.MercCmdHoliday, mercHoliday, computerName);
                                cmdMgr.Add(cmd2Scheduler);
                            }
                            success = true;
                        }
                    }
                }
            } catch(Exception ex) {
                // Traced, then rethrown or swallowed as ExHandler.Handle decides; if swallowed,
                // the leading command stays queued and false is returned.
                ex.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
            return success;
        }

        /// <summary>
        /// Will create a card config command with every card stored in the SCP
        /// </summary>
        /// <param name="panel">The ID of the SCP to get Cards</param>
        /// <param name="cmdMgr">Command manager to which the commands will be added.</param>
        /// <param name="timeoutMilliseconds">Minimum command timeout in milliseconds.</param>
        /// <returns>True if the card config command was sucessfully built.</returns>
        private bool CardsConfig(int panel, MercuryCmdManager cmdMgr, int timeoutMilliseconds = 0) {
            bool success = false;
            try {
                // CardDatabaseConfig runs first, so its commands precede every card create in
                // cmdMgr. Its result becomes the return value when the card query yields no rows;
                // any rows overwrite it with true.
                success = CardDatabaseConfig(panel, true, cmdMgr);

                using(SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr)) {
                    SqlCommand cmd = SqlConfigCmd("ID_Command_5304", panel);
                    cmd.Connection = cn;
                    // CommandTimeout is in seconds, so the millisecond argument is divided using
                    // integer division and can only raise the timeout. 45000 ms gives 45 s against
                    // a current 30; 999 ms gives 0, and the existing value stays.
                    cmd.CommandTimeout = Math.Max(cmd.CommandTimeout, timeoutMilliseconds / 1000);
                        // Associate command with the connection
                    // Open the connection to execute ExecuteReader 
                    cn.Open();
                    using(SqlDataReader rdr = cmd.ExecuteReader()) {
                        if(rdr.HasRows) {
                            while(rdr.Read()) {
                                MERC_CMD_CARD_CREATE mercCardCreate = new MERC_CMD_CARD_CREATE();
                                mercCardCreate.LastModified = 0;
                                mercCardCreate.scp_number = SqlParamHelper.GetShort(rdr["SCP_ID"]);
                                mercCardCreate.flags = SqlParamHelper.GetShort(rdr["Flags"]);
                                // The card number is read as a long.
                                mercCardCreate.card_number = SqlParamHelper.GetLong(rdr["Card_Number"]);
                                mercCardCreate.issue_code = SqlParamHelper.GetInt(rdr["Issue_Code"]);
                                // The PIN string gets an explicit trailing null character.
                                mercCardCreate.pin = SqlParamHelper.GetString(rdr["PinNumber"]) + '\0';
                                // As with the other array columns, the preallocated buffer is
                                // replaced by the column's bytes, and a DBNull value makes the
                                // cast throw. The target arrays are fixed at 128 shorts for alvl,
                                // 8 for user_level and 64 for alvl_prec.
                                byte[] alvlArray = new byte[64];
                                alvlArray = (Byte[])(rdr["AccessLevels"]);
                                mercCardCreate.alvl = new short[128];
                                ByteArrayToShortArray(alvlArray, mercCardCreate.alvl);
                                mercCardCreate.apb_loc = SqlParamHelper.GetShort(rdr["APB_Location"]);
                                mercCardCreate.use_count = SqlParamHelper.GetShort(rdr["Use_Count"]);
                                // Activation and deactivation times come from the ActTimeSecs and
                                // DeActTimeSecs columns as ints.
                                mercCardCreate.act_time = SqlParamHelper.GetInt(rdr["ActTimeSecs"]);
                                mercCardCreate.dact_time = SqlParamHelper.GetInt(rdr["DeActTimeSecs"]);
                                // Convert.ToUInt16 throws on DBNull or on a value outside 0 to
                                // 65535, aborting the remaining rows through the catch.
                                mercCardCreate.vac_date = Convert.ToUInt16(rdr["VacDayOffset"]);
                                mercCardCreate.vac_days = SqlParamHelper.GetShort(rdr["Vacation_Days"]);
                                mercCardCreate.tmp_date = Convert.ToUInt16(rdr["TempDayOffset"]);
                                mercCardCreate.tmp_days = SqlParamHelper.GetShort(rdr["TemporaryUpgrade_Days"]);
                                byte[] userlvlArray = new byte[8];
                                userlvlArray = (Byte[])(rdr["userlevel"]);
                                mercCardCreate.user_level = new short[8];
                                ByteArrayToShortArray(userlvlArray, mercCardCreate.user_level);
                                byte[] alvlprecArray = new byte[64];
                                alvlprecArray = (Byte[])(rdr["alvlprec"]);
                                mercCardCreate.alvl_prec = new short[64];
                                ByteArrayToShortArray(alvlprecArray, mercCardCreate.alvl_prec);
                                mercCardCreate.asset_group = SqlParamHelper.GetShort(rdr["Asset_Group"]);
                                string computerName = SqlParamHelper.GetString(rdr["ComputerName"]);
                                string encodedData = SqlParamHelper.GetString(rdr["EncodedData"]);
                                // freeform has eight entries, but only the first gets data:
                                // EncodedCardDataBytes built from the encoded data and the card
                                // number. The rest keep default values.
                                mercCardCreate.freeform = new MERC_CMD_CARD_CREATE.StringSizeConst128AsString[8];
                                mercCardCreate.freeform[0].Value = EncodedCardDataBytes(encodedData,
                                    mercCardCreate.card_number);
                                MercuryCmd cmd2Scheduler = new MercuryCmd(panel, MercuryCfgCmnd.MercCmdCardCreate, mercCardCreate, computerName);

                                // Add the command to the list
                                cmdMgr.Add(cmd2Scheduler);
                            }
                            // Set after the loop only when rows exist, overwriting the
                            // CardDatabaseConfig result.
                            success = true;
                        }
                    }

                }

            } catch(Exception ex) {
                // Traced, then rethrown or swallowed as ExHandler.Handle decides; commands queued
                // before the failure, including those from CardDatabaseConfig, stay in cmdMgr.
                ex.WriteToTrace();
                if(AppContext.One.ExHandler.Handle(ex)) { throw; }
            }
            return success;
        }

        #endregion
    }
}
