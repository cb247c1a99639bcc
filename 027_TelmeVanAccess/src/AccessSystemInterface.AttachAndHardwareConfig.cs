/*
 * Builds Mercury panel configuration commands from rows of the system database and either hands
 * them to a caller or sends them. Each config method opens its own SqlConnection and runs the
 * command SqlConfigCmd gives for a command id and panel. It turns every row into one request
 * structure, wrapped in a MercuryCmd aimed at the row's ComputerName. MSP1Config and AttachSCP
 * pass their commands to an Action, the SIO, input, output, reader, card database, monitor point
 * and control point methods add theirs to a shared MercuryCmdManager, and DetachPanelIfAttached
 * sends its command itself. Errors are written to trace, and the config methods then let
 * AppContext.One.ExHandler decide whether to rethrow or return false.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;

using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

using TelmeVan.Access.Common;

namespace TelmeVan.Access
{
    public partial class AccessSystemInterface : MarshalByRefObject, Common.IAsi
    {
        /// <summary>
        /// Sends a detach command for one panel on one channel, but only when the panel service
        /// reports it attached. Any exception is traced and always rethrown, unlike the config
        /// methods below, which ask the exception handler first.
        /// </summary>
        public void DetachPanelIfAttached(short nChannelID, short nPanelID, string sPanelServiceComputer)
        {
            try
            {
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                MERC_CMD_ATTACHSCP mercconfigreq = new MERC_CMD_ATTACHSCP();
                // A return of 0 from IsPanelAttached ends the method before the request is filled
                // or anything is sent. Any other value counts as attached.
                if (ASMClient.IsPanelAttached(nPanelID, sPanelServiceComputer) == 0)
                {
                    return; // PANEL is not attached -- Nothing to do
                }

                mercconfigreq.ChannelID = nChannelID;
                mercconfigreq.SCPNumber = nPanelID;
                // ToAltPort is fixed at 0 here, while AttachSCP derives it from the redundancy
                // column of each row.
                mercconfigreq.ToAltPort = 0;

                MercuryCmd cmd = new MercuryCmd(
                                        nPanelID,
                                        MercuryCfgCmnd.MercuryCmdDetachScp,
                                        mercconfigreq,
                                        sPanelServiceComputer
                                    );

                // 10000 is passed through as given. The returned results are discarded, so this
                // method reports nothing back to its caller.
                cmdMgr.SendSingleCommandGetResults(cmd, 10000);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Builds one attach command, or a detach command when attach is false, for each polling
        /// row the ID_Command_207 query returns for the panel. Each command goes to
        /// addCommandAction instead of being sent here.
        /// </summary>
        public void AttachSCP(int panel, bool attach, Action<MercuryCmd> addCommandAction)
        {
            // Debug.Assert only checks in debug builds. In release a null action fails with
            // NullReferenceException at the first row, and the catch below then passes that to the
            // exception handler.
            Debug.Assert(null != addCommandAction);

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The command from SqlConfigCmd is given this method's connection before the
                    // connection is opened. Disposing the connection at the end of the using
                    // closes it for the reader as well.
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_207", panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        // With no rows nothing is passed to addCommandAction and the method
                        // returns normally.
                        if (sqldr.HasRows)
                        {
                            // The loop stops at the first row whose IsPolling is false, so rows
                            // after it are not read at all, even if they poll.
                            while (sqldr.Read() && SqlParamHelper.GetBool(sqldr["IsPolling"], true))
                            {
                                MERC_CMD_ATTACHSCP mercconfigreq = new MERC_CMD_ATTACHSCP();

                                mercconfigreq.SCPNumber = SqlParamHelper.GetShort(sqldr["SCP_ID"]);
                                mercconfigreq.ChannelID = SqlParamHelper.GetShort(sqldr["Channel_ID"]);

                                //Setup alt port
                                if (SqlParamHelper.GetBool(sqldr["IsRedundant"], false))
                                {
                                    // For a redundant row the alternate port comes from
                                    // PortNumber. For example, PortNumber 2 gives ToAltPort 2,
                                    // while a non-redundant row always gets 0.
                                    mercconfigreq.ToAltPort = SqlParamHelper.GetShort(sqldr["PortNumber"]);
                                }
                                else
                                {
                                    mercconfigreq.ToAltPort = 0;
                                }
                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                // The command targets the row's ComputerName rather than a
                                // parameter, so each row can go to a different panel service
                                // computer.
                                MercuryCmd cmd = new MercuryCmd(
                                        panel,
                                        MercuryCfgCmnd.MercuryCmdAttachScp,
                                        mercconfigreq,
                                        szComputerName,
                                        "Attach SCP to Channel Command(207)"
                                    );

                                // Detach reuses the same request structure and only swaps
                                // CommandType after construction. The description text passed to
                                // the constructor keeps the attach wording.
                                if (!attach)
                                {
                                    cmd.CommandType = MercuryCfgCmnd.MercuryCmdDetachScp;
                                }

                                addCommandAction(cmd);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Handle decides the outcome: true rethrows with the original stack, false
                // swallows the error. Commands already passed to addCommandAction stay passed
                // either way.
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

        }

        #region Private Methods

        /// <summary>
        /// Perform the MSP1 Configuration for a given Panel.  This method queries the DB, builds the MERC_CMD_MSP1
        /// structure, performs the command, and takes appropriate action based on any errors.
        /// </summary>
        /// <param name="panel">see <see cref="MercuryCmd.Panel"/></param>
        /// <returns>Returns TRUE if able to configure a Port on this SCP's Channel.  False otherwise.</returns>
        private bool MSP1Config(int panel, Action<MercuryCmd> addCommandAction)
        {
            Debug.Assert(null != addCommandAction);


            // Becomes true once the query has rows and every row is processed, even if the filters
            // below skipped every port. It stays false for an empty result or a swallowed
            // exception.
            bool returnval = false;

            try
            {
                using (var sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The same connection string serves both the raw SqlConnection and each
                    // PremisysDataContext, so both read the same system database.
                    var sqlcm = SqlConfigCmd("ID_Command_108", panel);
                    sqlcm.Connection = sqlcn;

                    sqlcn.Open();

                    using (var sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                // A new PremisysDataContext is opened for every row, so each row's
                                // port lookup is a separate LINQ query against SCPChannels.
                                using (var datacontext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                                {
                                    var szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);
                                    var downstreamEnabled = SqlParamHelper.GetBool(sqldr["IsDownstreamEnabled"], false);

                                    // Each flag is read once per row, before the port loop, and
                                    // applies to every port/driver entry of that row.
                                    var isPort1PimOrGateway = SqlParamHelper.GetBool(sqldr["IsPort1PimOrGateway"], false);
                                    var isPort2PimOrGateway = SqlParamHelper.GetBool(sqldr["IsPort2PimOrGateway"], false);
                                    var isPort1NineThousand = SqlParamHelper.GetBool(sqldr["IsPort1NineThousand"], false);
                                    var isPort2NineThousand = SqlParamHelper.GetBool(sqldr["IsPort2NineThousand"], false);
                                    var isPort1WiqGateway = SqlParamHelper.GetBool(sqldr["IsPort1WiQGateway"], false);
                                    var isPort2WiqGateway = SqlParamHelper.GetBool(sqldr["IsPort2WiQGateway"], false);

                                    // SCPType_ID is cast to ScpType so the LP4502, EP1501 and
                                    // LP1501 checks below can compare enums. The lookup casts it
                                    // back to int.
                                    var scptype = (ScpType)SqlParamHelper.GetInt(sqldr["SCPType_ID"]);
                                    // Distinct over the (type, port, driver) triple yields one
                                    // entry per port/driver pair for this SCP type, and each entry
                                    // becomes its own MSP1 command. For example, a type listed
                                    // with ports 1 and 2 yields two commands per row.
                                    var portDrivers = datacontext.SCPChannels
                                                        .Where(s => s.SCPType_ID == (int)scptype)
                                                        .Select(s => new
                                                        {
                                                            s.SCPType_ID,
                                                            s.Port,
                                                            s.SIODriver,
                                                        })
                                                        .Distinct();

                                    foreach (var portDriver in portDrivers)
                                    {
                                        // Only SCP number, baud rate, reply time, port and driver
                                        // come from data. Every other field starts at 0, and the
                                        // port checks below may override baud rate, protocol and
                                        // port.
                                        var mercconfigreq = new MERC_CMD_MSP1
                                        {
                                            LastModified = 0,
                                            SCPNumber = SqlParamHelper.GetShort(sqldr["SCP_ID"]),
                                            Device_Type = 0,
                                            nDirection = 0,
                                            Poll_Addr = 0,
                                            Baud_Rate = SqlParamHelper.GetInt(sqldr["MSPBaudRate"]),
                                            Reply_Time = SqlParamHelper.GetShort(sqldr["MSPReplyTimeout"]),
                                            Protocol = 0,
                                            nDialect = 0,
                                            Port_Number = portDriver.Port,
                                            MSP1_Driver_Number = portDriver.SIODriver
                                        };

                                        // The & operators are the non-short-circuit form on bools
                                        // and give the same result as && here. A port 1 or 2
                                        // flagged PimOrGateway gets baud 9600 and protocol 1 in
                                        // place of the row's MSPBaudRate.
                                        if (((mercconfigreq.Port_Number == 1) & isPort1PimOrGateway) ||
                                            ((mercconfigreq.Port_Number == 2) & isPort2PimOrGateway))
                                        {
                                            mercconfigreq.Baud_Rate = 9600;
                                            mercconfigreq.Protocol = 1;
                                        }

                                        // A NineThousand port only forces baud 9600 and keeps
                                        // whatever protocol was set so far.
                                        if (((mercconfigreq.Port_Number == 1) & isPort1NineThousand) ||
                                            ((mercconfigreq.Port_Number == 2) & isPort2NineThousand))
                                        {
                                            mercconfigreq.Baud_Rate = 9600;
                                        }

                                        // This test runs after the two above, so its protocol 14
                                        // replaces protocol 1, and Port_Number is rewritten to 4.
                                        // Port 1 qualifies only on LP4502, port 2 on any type. For
                                        // example, an LP4502 with both port 1 WiQ and PimOrGateway
                                        // flags ends with baud 9600, protocol 14 and port 4,
                                        // keeping the driver looked up for port 1.
                                        if (((scptype == ScpType.LP4502 && mercconfigreq.Port_Number == 1) & isPort1WiqGateway) ||
                                             ((mercconfigreq.Port_Number == 2) & isPort2WiqGateway))
                                        {
                                            mercconfigreq.Protocol = 14;
                                            mercconfigreq.Port_Number = 4;
                                        }

                                        // Port 1 on EP1501 and LP1501 is dropped while downstream
                                        // is disabled. Because this runs after the rewrite, an
                                        // entry already moved to port 4 is not affected.
                                        if ((scptype == ScpType.EP1501 || scptype == ScpType.LP1501) &&
                                            mercconfigreq.Port_Number == 1 && !downstreamEnabled)
                                            continue;

                                        // Any port 4 entry, including one rewritten by the WiQ
                                        // check, is dropped when PoeHardwareEnabled converts to
                                        // false. Convert.ToBoolean throws FormatException on text
                                        // other than true or false, which the catch hands to the
                                        // exception handler.
                                        if (mercconfigreq.Port_Number == 4 && !Convert.ToBoolean(ConfigValue.ReadValue("PoeHardwareEnabled", "True")))
                                            continue;

                                        // Each surviving port/driver entry becomes its own MSP1
                                        // command for the panel, aimed at the row's ComputerName.
                                        addCommandAction(new MercuryCmd(panel, MercuryCfgCmnd.MercuryCmdMsp1, mercconfigreq, szComputerName));
                                    }
                                }
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // As in AttachSCP, a swallowed exception leaves returnval false. Commands passed
                // to addCommandAction before the failure stay passed.
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }

        /// <summary>
        /// Adds one SIO command per row of the ID_Command_109 query to cmdMgr, plus network
        /// configuration through SIONetworkConfig for port 4 and model 180 modules. Returns true
        /// under the same rules as MSP1Config.
        /// </summary>
        private bool SIOConfig(int Panel, MercuryCmdManager cmdMgr)
        {
            Debug.Assert(null != cmdMgr);

            bool returnval = false;

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_109", Panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                MERC_CMD_SIO mercconfigreq = new MERC_CMD_SIO();

                                //We search for the proper port name so we need the key to do this
                                ScpType scptype = (ScpType)SqlParamHelper.GetInt(sqldr["SCPType_ID"]);
                                mercconfigreq.LastModified = 0;
                                mercconfigreq.SCPNumber = SqlParamHelper.GetShort(sqldr["SCP_ID"]);
                                mercconfigreq.SIO_Number = SqlParamHelper.GetShort(sqldr["Mercury_SIO_Index"]);
                                mercconfigreq.NumOfInputs = SqlParamHelper.GetShort(sqldr["InputCnt"]);
                                mercconfigreq.NumOfOutputs = SqlParamHelper.GetShort(sqldr["OutputCnt"]);
                                mercconfigreq.NumOfReaders = SqlParamHelper.GetShort(sqldr["ReaderCnt"]);
                                // Model takes the SIO type id. The remap below changes only the id
                                // 32101, to 101, and leaves every other id as read.
                                mercconfigreq.Model = SqlParamHelper.GetShort(sqldr["SIOType_ID"]);
                                //This device is not defined in the firmware, but 101 is valid and not defined
                                if (32101 == mercconfigreq.Model)
                                {
                                    mercconfigreq.Model = 101;
                                }
                                mercconfigreq.Revision = 0;
                                mercconfigreq.SerialNumberLow = 0;
                                // The serial number fields are fixed for every module, low 0 and
                                // high -1, regardless of the row.
                                mercconfigreq.SerialNumberHigh = -1;
                                mercconfigreq.EnableComm = SqlParamHelper.GetShort(sqldr["Enable"]);

                                // The raw port is kept separately because mercconfigreq.Port
                                // receives the driver number, not this port. The PoE check below
                                // still tests the raw value.
                                short port = SqlParamHelper.GetShort(sqldr["Port"]);

                                //Setup port
                                using (PremisysDataContext datacontext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                                {
                                    // First throws InvalidOperationException when SCPChannels has
                                    // no entry for this type and port. That ends the whole loop
                                    // through the catch, while commands added for earlier rows
                                    // remain in cmdMgr.
                                    short sioDriver = datacontext.SCPChannels
                                                        .Where(s => s.SCPType_ID == (short)scptype && s.Port == port)
                                                        .First().SIODriver;

                                    mercconfigreq.Port = sioDriver;
                                }

                                // For a port 4 module with PoeHardwareEnabled true,
                                // SIONetworkConfig is called with false before this module's own
                                // SIO command is added. The model 180 call below passes true and
                                // comes after it.
                                if (port == 4 && Convert.ToBoolean(ConfigValue.ReadValue("PoeHardwareEnabled", "True")))
                                {
                                    SIONetworkConfig(Panel, SqlParamHelper.GetShort(sqldr["SIO_ID"]), cmdMgr, false);
                                }

                                mercconfigreq.Channel_out = SqlParamHelper.GetShort(sqldr["Channel_Out"]);
                                mercconfigreq.Channel_in = SqlParamHelper.GetShort(sqldr["Channel_In"]);
                                mercconfigreq.PhysicalAddress = SqlParamHelper.GetShort(sqldr["PhysicalAddress"]);
                                mercconfigreq.MaxErrors = SqlParamHelper.GetShort(sqldr["MaxSIORetryCount"]);
                                // Flags takes the Reverse column as read, with no mapping here.
                                mercconfigreq.Flags = SqlParamHelper.GetShort(sqldr["Reverse"]);
                                // The three Next indices are copied as read, with no range check
                                // here.
                                mercconfigreq.SioNumberNextInputs = SqlParamHelper.GetShort(sqldr["Mercury_SIO_NextInput_Index"]);
                                mercconfigreq.SioNumberNextOutputs = SqlParamHelper.GetShort(sqldr["Mercury_SIO_NextOutput_Index"]);
                                mercconfigreq.SioNumberNextReaders = SqlParamHelper.GetShort(sqldr["Mercury_SIO_NextReader_Index"]);

                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                MercuryCmd cmd = new MercuryCmd(Panel, MercuryCfgCmnd.MercuryCmdSio, mercconfigreq, szComputerName);
                                // SIO commands enter cmdMgr in the query's row order.
                                cmdMgr.Add(cmd);

                                // Model is tested after the 32101 remap, so only a row holding 180
                                // triggers this call. It runs once per such row, with the SIO_ID
                                // from the same row.
                                if (mercconfigreq.Model == 180)
                                {
                                    SIONetworkConfig(Panel, SqlParamHelper.GetShort(sqldr["SIO_ID"]), cmdMgr, true);
                                }
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }

        /// <summary>
        /// Does the input config.
        /// </summary>
        /// <param name="Panel">The panel.</param>
        /// <returns></returns>
        private bool InputConfig(int Panel, MercuryCmdManager cmdMgr)
        {
            // Stays false when the ID_Command_110 query returns no rows or an exception is
            // swallowed. Otherwise it becomes true after each row has added one input command.
            bool returnval = false;

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_110", Panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                MERC_CMD_INPUT mercconfigreq = new MERC_CMD_INPUT();

                                mercconfigreq.LastModified = 0;
                                mercconfigreq.SCP_Number = SqlParamHelper.GetShort(sqldr["SCP_ID"]);
                                mercconfigreq.SIO_Number = SqlParamHelper.GetShort(sqldr["Mercury_SIO_Index"]);
                                mercconfigreq.InputNumber = SqlParamHelper.GetShort(sqldr["Mercury_Input_Index"]);
                                // Conversion table, debounce and hold times are copied from the
                                // row unchanged, with no range checks here.
                                mercconfigreq.InputConvTableNum = SqlParamHelper.GetShort(sqldr["ICVT_ID"]);
                                mercconfigreq.DebounceTime = SqlParamHelper.GetShort(sqldr["Debounce"]);
                                mercconfigreq.HoldTime = SqlParamHelper.GetShort(sqldr["Hold_Time"]);

                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                MercuryCmd cmd = new MercuryCmd(Panel, MercuryCfgCmnd.MercuryCmdInput, mercconfigreq, szComputerName);
                                // Commands enter cmdMgr in row order, and nothing here removes
                                // repeated input indices.
                                cmdMgr.Add(cmd);
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }

        /// <summary>
        /// Follows the same pattern as InputConfig: one output command per row of ID_Command_111,
        /// with the relay mode taken from RelayMode_ID.
        /// </summary>
        private bool OutputConfig(int Panel, MercuryCmdManager cmdMgr)
        {
            bool returnval = false;

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_111", Panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                MERC_CMD_OUTPUT mercconfigreq = new MERC_CMD_OUTPUT();

                                mercconfigreq.LastModified = 0;
                                mercconfigreq.SCP_Number = SqlParamHelper.GetShort(sqldr["SCP_ID"]);
                                mercconfigreq.SIO_Number = SqlParamHelper.GetShort(sqldr["Mercury_SIO_Index"]);
                                mercconfigreq.OutputNumber = SqlParamHelper.GetShort(sqldr["Mercury_OutPut_Index"]);
                                mercconfigreq.RelayMode = SqlParamHelper.GetShort(sqldr["RelayMode_ID"]);

                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                MercuryCmd cmd = new MercuryCmd(Panel, MercuryCfgCmnd.MercuryCmdOutput, mercconfigreq, szComputerName);
                                cmdMgr.Add(cmd);
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }

        /// <summary>
        /// Adds one reader command per row of ID_Command_112 and packs the OSDP columns into
        /// osdp_flags. It then keeps either those flags or the card format and keypad settings,
        /// depending on LED_DriveMode.
        /// </summary>
        private bool ReaderConfig(int Panel, MercuryCmdManager cmdMgr)
        {
            bool returnval = false;

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_112", Panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                MERC_CMD_READER mercconfigreq = new MERC_CMD_READER();

                                mercconfigreq.LastModified = 0;
                                mercconfigreq.SCP_Number = SqlParamHelper.GetShort(sqldr["SCP_ID"]);
                                mercconfigreq.SIO_Number = SqlParamHelper.GetShort(sqldr["Mercury_SIO_Index"]);
                                mercconfigreq.ReaderNumber = SqlParamHelper.GetShort(sqldr["Mercury_Reader_Index"]);
                                mercconfigreq.CardDataFormatFlags = SqlParamHelper.GetShort(sqldr["CardDataFormatFlags"]);
                                mercconfigreq.KeypadMode = SqlParamHelper.GetShort(sqldr["KeypadMode_ID"]);
                                mercconfigreq.LED_DriveMode = SqlParamHelper.GetShort(sqldr["LEDDriveMode_ID"]);
                                // OSDP Reader communications configurations.
                                short nBaudRate = SqlParamHelper.GetShort(sqldr["OSDP_BaudRate"]);
                                // -1 is mapped to 0 before masking. Without this, -1 & 7 would put
                                // 7 in the baud bits, and -1 & 3 would put 3 in the address bits.
                                if (nBaudRate == -1) { nBaudRate = 0; }
                                short nAddress = SqlParamHelper.GetShort(sqldr["OSDP_Address"]);
                                if (nAddress == -1) { nAddress = 0; }
                                bool bSecureMode = SqlParamHelper.GetBool(sqldr["OSDP_SecureMode"], false);
                                bool bTracing = SqlParamHelper.GetBool(sqldr["OSDP_Tracing"], false);
                                // Secure mode goes in bit 7, the address in bits 5-6, tracing in
                                // bit 4 and the baud in bits 0-2, and bit 3 stays 0. Shifts bind
                                // tighter than & and |, so secure true, address 2, tracing false
                                // and baud 5 give 128 | 64 | 0 | 5 = 197. An address above 3 is
                                // truncated, so 5 becomes 1.
                                mercconfigreq.osdp_flags = (short)((bSecureMode ? 1 : 0) << 7
                                                                        | (nAddress & 3) << 5
                                                                        | (bTracing ? 1 : 0) << 4
                                                                        | nBaudRate & 7);

                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                // Drive mode 7 zeroes the card format flags and keypad mode and
                                // keeps the OSDP flags. Any other mode keeps those two and zeroes
                                // the OSDP flags, so the OSDP columns reach the command only for
                                // mode 7.
                                if (mercconfigreq.LED_DriveMode == 7)
                                {
                                    mercconfigreq.CardDataFormatFlags = 0;
                                    mercconfigreq.KeypadMode = 0;
                                }
                                else
                                {
                                    mercconfigreq.osdp_flags = 0;
                                }

                                MercuryCmd cmd = new MercuryCmd(Panel, MercuryCfgCmnd.MercuryCmdReader, mercconfigreq, szComputerName);
                                cmdMgr.Add(cmd);
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }

        /// <summary>
        /// Does the card database config.
        /// </summary>
        /// <param name="Panel">The panel.</param>
        /// <param name="bClearDatabase">if set to <c>true</c> [b clear database].</param>
        /// <returns></returns>
        private bool CardDatabaseConfig(int Panel, bool bClearDatabase, MercuryCmdManager cmdMgr)
        {
            // Adds one card database command per row of ID_Command_1105. The result follows the
            // same rules as the other config methods.
            bool returnval = false;

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_1105", Panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                MERC_CMD_CARDDATABASE mercconfigreq = new MERC_CMD_CARDDATABASE();

                                mercconfigreq.SCP_Number = SqlParamHelper.GetShort(sqldr["SCP_ID"]);

                                if (bClearDatabase)
                                {
                                    // Clearing sends the same command with NumberOfCards 0 in
                                    // place of the stored count. Every other setting still comes
                                    // from the row.
                                    mercconfigreq.NumberOfCards = 0;
                                }
                                else
                                {
                                    // NumberOfCards is read with GetInt while the other sizes use
                                    // GetShort, so the count is not held to the short range.
                                    mercconfigreq.NumberOfCards = SqlParamHelper.GetInt(sqldr["NumberOfCards"]);
                                }

                                mercconfigreq.AccessLevelsPerCard = SqlParamHelper.GetShort(sqldr["AccessLevelsPerCard"]);
                                mercconfigreq.PinDigits = SqlParamHelper.GetShort(sqldr["PinDigits"]);
                                mercconfigreq.StoreIssueCode = SqlParamHelper.GetShort(sqldr["StoreIssueCode"]);
                                mercconfigreq.StoreAntipassbackLocation = SqlParamHelper.GetShort(sqldr["StoreAntipassbackLoc"]);
                                mercconfigreq.StoreActivationDate = SqlParamHelper.GetShort(sqldr["StoreActivationDate"]);
                                mercconfigreq.StoreExpirationDate = SqlParamHelper.GetShort(sqldr["StoreExpirationDate"]);
                                mercconfigreq.StoreVacationDate = SqlParamHelper.GetShort(sqldr["StoreVacationDate"]);
                                mercconfigreq.StoreUpgradeDate = SqlParamHelper.GetShort(sqldr["StoreUpgradeDate"]);
                                mercconfigreq.NumberOfUserLevels = SqlParamHelper.GetShort(sqldr["NumberOfUserLevels"]);
                                mercconfigreq.StoreUseLimit = SqlParamHelper.GetShort(sqldr["StoreUseLimit"]);
                                mercconfigreq.SupportTimedAntipassback = SqlParamHelper.GetShort(sqldr["SupportTimedAntipassback"]);
                                mercconfigreq.PrecisionAccessTimezones = SqlParamHelper.GetShort(sqldr["PrecisionAccessTimezones"]);
                                mercconfigreq.HostResponseTimeout = SqlParamHelper.GetShort(sqldr["HostResponseTimeout"]);
                                mercconfigreq.StoreAssetGroups = SqlParamHelper.GetShort(sqldr["StoreAssetGroups"]);
                                mercconfigreq.MxmUserType = SqlParamHelper.GetShort(sqldr["MxmUserType"]);
                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                //These values are not sent from Host to SCP so just initialize them.
                                short encodedCardLength = SqlParamHelper.GetShort(sqldr["EncodedCardLength"]);
                                // One encoded length drives three fields. For example, 16 gives
                                // block size 16, field type 1 and field size 16, while 0 gives
                                // type 0 and size 0. A negative value also gives type 0 but is
                                // copied as is into both sizes.
                                mercconfigreq.nFreeformBlockSize = encodedCardLength;
                                mercconfigreq.fldsFreeform1.fieldType = (short)(encodedCardLength > 0 ? 1 : 0);
                                mercconfigreq.fldsFreeform1.fieldSize = encodedCardLength;

                                // AccessExceptionList is stored as a short, with no conversion to
                                // a bool.
                                mercconfigreq.bAccExceptionList = SqlParamHelper.GetShort(sqldr["AccessExceptionList"]);

                                MercuryCmd cmd = new MercuryCmd(
                                                            Panel,
                                                            MercuryCfgCmnd.MercuryCmdCardDatabase,
                                                            mercconfigreq,
                                                            szComputerName
                                                        );
                                cmdMgr.Add(cmd);
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }

        /// <summary>
        /// Does the monitor point config.
        /// </summary>
        /// <param name="Panel">The panel.</param>
        /// <returns></returns>
        private bool MonitorPointConfig(int Panel, MercuryCmdManager cmdMgr)
        {
            // Adds one monitor point command per row of ID_Command_113, each tying a monitor point
            // index to an input index on the same SIO.
            bool returnval = false;

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_113", Panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                MERC_CMD_MONITORPOINT mercconfigreq = new MERC_CMD_MONITORPOINT();

                                mercconfigreq.LastModified = 0;
                                mercconfigreq.SCP_Number = SqlParamHelper.GetShort(sqldr["SCP_ID"]);
                                // Unlike the other columns, Mercury_SIO_Index is converted with
                                // Convert.ToInt16, which throws InvalidCastException on DBNull. A
                                // null index therefore ends the loop through the catch, leaving
                                // earlier commands in cmdMgr.
                                mercconfigreq.SIO_Number = Convert.ToInt16(sqldr["Mercury_SIO_Index"]);
                                mercconfigreq.MonitorPointNumber = SqlParamHelper.GetShort(sqldr["Mercury_MonitorPoint_Index"]);
                                mercconfigreq.InputPointNumber = SqlParamHelper.GetShort(sqldr["Mercury_Input_Index"]);
                                mercconfigreq.LogFunctionCode = SqlParamHelper.GetShort(sqldr["LogFunctionCode_ID"]);
                                mercconfigreq.MonitorPointMode = SqlParamHelper.GetShort(sqldr["MonitorPointMode_ID"]);
                                mercconfigreq.EntryDelay = SqlParamHelper.GetShort(sqldr["Entry_Delay"]);
                                mercconfigreq.ExitDelay = SqlParamHelper.GetShort(sqldr["Exit_Delay"]);
                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                MercuryCmd cmd = new MercuryCmd(Panel, MercuryCfgCmnd.MercuryCmdMonitorPoint, mercconfigreq, szComputerName);
                                // Monitor point commands enter cmdMgr in row order, after whatever
                                // the caller added before this method.
                                cmdMgr.Add(cmd);
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }

        /// <summary>
        /// Does the control point config.
        /// </summary>
        /// <param name="Panel">The panel.</param>
        /// <returns></returns>
        private bool ControlPointConfig(int Panel, MercuryCmdManager cmdMgr)
        {
            // Adds one control point command per row of ID_Command_114, pairing a control point
            // index with an output index and its default pulse time.
            bool returnval = false;

            try
            {
                using (SqlConnection sqlcn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlcm = SqlConfigCmd("ID_Command_114", Panel);
                    sqlcm.Connection = sqlcn;
                    sqlcn.Open();

                    using (SqlDataReader sqldr = sqlcm.ExecuteReader())
                    {
                        if (sqldr.HasRows)
                        {
                            while (sqldr.Read())
                            {
                                MERC_CMD_CONTROLPOINT mercconfigreq = new MERC_CMD_CONTROLPOINT();

                                mercconfigreq.LastModified = 0;
                                mercconfigreq.SCP_Number = SqlParamHelper.GetShort(sqldr["SCP_ID"]);
                                mercconfigreq.SIO_Number = SqlParamHelper.GetShort(sqldr["Mercury_SIO_Index"]);
                                mercconfigreq.ControlPointNumber = SqlParamHelper.GetShort(sqldr["Mercury_ControlPoint_Index"]);
                                mercconfigreq.OutputPointNumber = SqlParamHelper.GetShort(sqldr["Mercury_OutPut_Index"]);
                                mercconfigreq.DefaultPulseTime = SqlParamHelper.GetShort(sqldr["DefaultPulse"]);

                                string szComputerName = SqlParamHelper.GetString(sqldr["ComputerName"]);

                                MercuryCmd cmd = new MercuryCmd(Panel, MercuryCfgCmnd.MercuryCmdControlPoint, mercconfigreq, szComputerName);
                                cmdMgr.Add(cmd);
                            }

                            returnval = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Same outcome rule as the other config methods: true from Handle rethrows, and
                // false returns returnval, which is still false at that point.
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }

            return returnval;
        }
        #endregion //Private Methods
    }
}
