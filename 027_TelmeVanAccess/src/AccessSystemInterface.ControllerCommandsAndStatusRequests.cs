using System;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.ServiceModel;
using System.Net.Sockets;
using System.Web;
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;
using TelmeVan.Access.Common;
using TelmeVan.Extensions;

namespace TelmeVan.Access
{
	public partial class AccessSystemInterface : MarshalByRefObject, IAsi
	{
        #region IAsi Members

        // Bug 22147 - this IAsi command is (77) NOT USED (BUT STILL APPEARS IN MANAGER 2014 CLIENT SO KEEP FOR NOW...)
        public bool ScpFirmwareCommand(short scpId, string filename, string computerName, AsyncCallback resultHandler)
        {
            bool result = false;

            try
            {
                // A firmware command can be sent only to the computer the caller names; there is
                // no host lookup here.
                MERC_CMD_SCP_FIRMWARE cmd = new MERC_CMD_SCP_FIRMWARE();
                cmd.SCPNumber = scpId;
                cmd.FirmwareFilename = filename;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCPNumber, MercuryCfgCmnd.AccessCmndScpFirmware, cmd, computerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                // With no handler, the call blocks until results come back or the 30000 timeout
                // expires. The return value is then the manager's Success.
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);

                    result = cmdMgr.Success;
                }
                else
                {
                    //Bug 19300 - Command Response not in 3.3.
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    // In asynchronous mode, true only means the send was started. The real result
                    // is delivered to resultHandler.
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // The handler decides whether an exception goes back to the caller. When it does
                // not, the method returns false.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (78) NOT USED (BUT STILL APPEARS IN MANAGER 2014 CLIENT SO KEEP FOR NOW...)
        public bool SioFirmwareCommand(short scpId, short sioMercuryIndex, string filename, string computerName)
        {
            // With a null handler, the call goes down the synchronous path of the full overload
            // and waits for the result.
            return SioFirmwareCommand(scpId, sioMercuryIndex, filename, computerName, null);
        }

        // Bug 22147 - this IAsi command is (78) NOT USED (BUT STILL APPEARS IN MANAGER 2014 CLIENT SO KEEP FOR NOW...)
        public bool SioFirmwareCommand(short scpId, short sioMercuryIndex, string filename, string computerName, AsyncCallback resultHandler)
        {
            bool result = false;

            try
            {
                MERC_CMD_SIO_FIRMWARE cmd = new MERC_CMD_SIO_FIRMWARE();
                cmd.SCPNumber = scpId;
                cmd.SIONumber = sioMercuryIndex;
                cmd.FirmwareFilename = filename;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCPNumber, MercuryCfgCmnd.AccessCmndSioFirmware, cmd, computerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);

                    result = cmdMgr.Success;
                }
                else
                {
                    //Bug 19300 - Command Response not in 3.3.
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (84) NOT USED
        public bool OEMCodeCommand(short scpId, OEMIOType ioType, short sioNumber, int oemCode, long AuthorizationCode)
        {
            // A null handler here makes the full overload wait for the result instead of reporting
            // it through a callback.
            return OEMCodeCommand(scpId, ioType, sioNumber, oemCode, AuthorizationCode, null);
        }

        // Bug 22147 - this IAsi command is (84) NOT USED
        public bool OEMCodeCommand(short scpId, OEMIOType ioType, short sioNumber, int oemCode, long AuthorizationCode, AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                MERC_CMD_OEM_CONFIG cmd = new MERC_CMD_OEM_CONFIG();
                cmd.SCPNumber = scpId;
                // The enum is sent as its underlying numeric value, so the panel relies on the
                // order of the OEMIOType members.
                cmd.IOType = (short)ioType;
                cmd.SIONumber = sioNumber;
                cmd.OEMCode = oemCode;
                // Casting long to uint keeps only the low 32 bits in an unchecked context. For
                // example, 4294967296 becomes 0 and -1 becomes 4294967295.
                cmd.AuthorizationCode = (uint)AuthorizationCode;

                GetPanelServiceComputer(scpId, out sComputerName);
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCPNumber, MercuryCfgCmnd.AccessCmndOemConfiguraion, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);

                    result = cmdMgr.Success;
                }
                else
                {
                    //Bug 19300 - Command Response not in 3.3.
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (86) NOT USED  NOT USED (BUT STILL APPEARS IN MANAGER 2016 CLIENT SO KEEP FOR NOW...)
        public bool AlarmPointGroupSetCommand(Dictionary<short, List<short>> mapControllerToAlarmPoints, short mpgCommand, short overrideArg, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                // Every alarm point group command for every controller goes into one manager and
                // is sent in a single asynchronous call. An empty dictionary still reaches that
                // call with nothing added, and a null dictionary throws and ends in the catch.
                foreach (KeyValuePair<short, List<short>> pair in mapControllerToAlarmPoints)
                {
                    short controllerId = pair.Key;

                    // The host computer is looked up once per controller and shared by all of that
                    // controller's groups. Its return value is not checked here.
                    GetPanelServiceComputer(controllerId, out sComputerName);

                    foreach (short alarmPointIndex in pair.Value)
                    {
                        MERC_CMD_MONITORPOINT_GROUP_SET cmd = new MERC_CMD_MONITORPOINT_GROUP_SET();
                        cmd.SCP_Number = controllerId; // controller/panel
                        cmd.MonitorPointGroup = alarmPointIndex;
                        cmd.Command = mpgCommand;
                        cmd.CmdDependantArg = overrideArg;
                        MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndMonitorPointGroupSet, cmd, sComputerName);
                        cmdMgr.Add(mercCmd);
                    }
                }

                // Mar 2011 Bug 19300 - Command Responses not in 3.3.  Different flow in 3.3 & 4.
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);


                // True means only that dispatch returned without throwing. The outcome of the
                // commands reaches the caller through resultHandler.
                result = true; // We returned from the call
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }


        // Bug 22147 - this IAsi command is 91) NOT USED (BUT STILL APPEARS IN MANAGER 2014 CLIENT SO KEEP FOR NOW...)
        public bool MonitorPointGroupSetCommand(short scpId, short mpgMercuryIndex, short mpgCommand, short overrideArg, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_MONITORPOINT_GROUP_SET cmd = new MERC_CMD_MONITORPOINT_GROUP_SET();
                cmd.SCP_Number = scpId; // controller/panel
                cmd.MonitorPointGroup = mpgMercuryIndex;
                cmd.Command = mpgCommand;
                cmd.CmdDependantArg = overrideArg;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndMonitorPointGroupSet, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);

                // Mar 2011 Bug 19300 - Command Responses not in 3.3.  Different flow in 3.3 & 4.
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);


                result = true; // We returned from the call
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - This IAsi method (93) IS USED for PROCEDUREs (formerly control groups)
        public bool ProcedureControlCommand(short scpId, short procedureIndex, short procCommand, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                // The return value of the lookup is ignored, so the command is built with whatever
                // name the lookup outputs.
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_PROCEDURE_CONTROL cmd = new MERC_CMD_PROCEDURE_CONTROL();
                cmd.SCP_Number = scpId;
                cmd.ProcedureNumber = procedureIndex;
                cmd.Command = procCommand;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndControlGroupControl, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                // The send is always asynchronous. Even a null resultHandler goes straight to
                // SendCommandsGetResultsAsync, so this method never reports the panel's answer in
                // its return value.
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

                result = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Var111 Bug18330 - Added support for enabling and disabling download control.
        public bool ScpResetPanelCommand(short scpId, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                //// 20091104 SCP NUMBER IS MOVING TO INTEGER RANGE...REQUIRES EXTENSIVE BREAKING CHANGES IN STRUCTS TO GO TO 32 BIT
                //// FOR THE COMPANY LAUNCH, THIS WORKAROUND ONLY SUPPORTS SCP UP TO 0 - 32767
                //// LATER WE WILL FIX THE ISSUE FOR GREATER PANEL RANGE IF A CUSTOMER ASKS FOR THIS
                //// DONT CHANGE!! THIS CALL BREAKS ALL MANAGERS AND DEPENDANT PLUGINS
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_RESET cmd = new MERC_CMD_RESET();
                cmd.SCP_Number = scpId;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndReset, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                // A reset is sent asynchronously only. The true below means just that the command
                // was handed off.
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                result = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Var111 Bug18331 - Added support for sending current UTC time to TransDriver in the engine.
        public bool ScpSetPanelTimeCommand(short scpId, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                //// 20091104 SCP NUMBER IS MOVING TO INTEGER RANGE...REQUIRES EXTENSIVE BREAKING CHANGES IN STRUCTS TO GO TO 32 BIT
                //// FOR THE COMPANY LAUNCH, THIS WORKAROUND ONLY SUPPORTS SCP UP TO 0 - 32767
                //// LATER WE WILL FIX THE ISSUE FOR GREATER PANEL RANGE IF A CUSTOMER ASKS FOR THIS
                //// DONT CHANGE!! THIS CALL BREAKS ALL MANAGERS AND DEPENDANT PLUGINS
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_TIME cmd = new MERC_CMD_TIME();
                cmd.SCP_Number = scpId;
                // No time value is set on the command here. Only the panel number and the command
                // code are filled in.
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndScpSetTime, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

                result = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        /// <summary>
        /// Sets the transaction log index of the controller.
        /// </summary>
        /// <param name="scpId"></param>
        /// <param name="index"></param>
        /// <param name="resultHandler"></param>
        /// <returns></returns>
        public bool ScpSetTransactionLogIndexCommand(short scpId, int index, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                //// 20091104 SCP NUMBER IS MOVING TO INTEGER RANGE...REQUIRES EXTENSIVE BREAKING CHANGES IN STRUCTS TO GO TO 32 BIT
                //// FOR THE COMPANY LAUNCH, THIS WORKAROUND ONLY SUPPORTS SCP UP TO 0 - 32767
                //// LATER WE WILL FIX THE ISSUE FOR GREATER PANEL RANGE IF A CUSTOMER ASKS FOR THIS
                //// DONT CHANGE!! THIS CALL BREAKS ALL MANAGERS AND DEPENDANT PLUGINS
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_TRANINDEX cmd = new MERC_CMD_TRANINDEX();
                cmd.SCPNumber = scpId;
                // The index is an int, unlike the short panel and point numbers, and it is passed
                // to the panel unchanged.
                cmd.TransactionIndex = index;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCPNumber, MercuryCfgCmnd.AccessCmndTranIndex, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

                result = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        public bool ScpSetCommunicationPasswordCommand(short scpId, string password, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                //// 20091104 SCP NUMBER IS MOVING TO INTEGER RANGE...REQUIRES EXTENSIVE BREAKING CHANGES IN STRUCTS TO GO TO 32 BIT
                //// FOR THE COMPANY LAUNCH, THIS WORKAROUND ONLY SUPPORTS SCP UP TO 0 - 32767
                //// LATER WE WILL FIX THE ISSUE FOR GREATER PANEL RANGE IF A CUSTOMER ASKS FOR THIS
                //// DONT CHANGE!! THIS CALL BREAKS ALL MANAGERS AND DEPENDANT PLUGINS
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_SCP_PASSWORD cmd = new MERC_CMD_SCP_PASSWORD();
                cmd.SCP_Number = scpId;
                // The password string is passed as given, with no length or null check in this
                // method.
                cmd.Password = password;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndScpPwd, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

                result = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        public bool ScpSetPanelReportId(short scpId, short panelReportId, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                //// 20091104 SCP NUMBER IS MOVING TO INTEGER RANGE...REQUIRES EXTENSIVE BREAKING CHANGES IN STRUCTS TO GO TO 32 BIT
                //// FOR THE COMPANY LAUNCH, THIS WORKAROUND ONLY SUPPORTS SCP UP TO 0 - 32767
                //// LATER WE WILL FIX THE ISSUE FOR GREATER PANEL RANGE IF A CUSTOMER ASKS FOR THIS
                //// DONT CHANGE!! THIS CALL BREAKS ALL MANAGERS AND DEPENDANT PLUGINS
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_SCP_REPORT_ID cmd = new MERC_CMD_SCP_REPORT_ID();
                cmd.SCP_Number = scpId;
                // The report id is copied to the panel command as given, without any range check.
                cmd.ReportId = panelReportId;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndScpReportId, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

                result = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (120) NOT USED 
        public bool TimeZoneControlCommand(short timezoneId, short timezoneCommand, System.AsyncCallback resultHandler)
        {
            // Access Software Platform Proposal for Mercury Efficiency Improvements - March 2009
            List<short> timezoneIds = new List<short>();
            // A single id is wrapped in a list so that it goes through the same database-driven
            // path as the batch overload.
            timezoneIds.Add(timezoneId);
            return TimeZoneControlCommand(timezoneIds, timezoneCommand, resultHandler);
        }

        // Bug 22147 - this IAsi command is (120) NOT SED ANYMORE - CAN REMOVE THIS CALL WHEN WE VERY MANAGER AND PLUG-IN KNOCK THIS WEIRD TUPLE DOWN
        public bool TimeZoneControlCommand(List<short> timezoneIds, short timezoneCommand, System.AsyncCallback resultHandler)
        {
            // Access Software Platform Proposal for Mercury Efficiency Improvements - March 2009
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                using (SqlConnection Conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Access Software Platform Proposal for Mercury Efficiency Improvements - March 2009
                    Conn.Open(); //Bug18061 re-factor older dBase libraries away from GLAccess.
                    foreach (short timezoneId in timezoneIds)
                    {
                        // Access Software Platform Proposal for Mercury Efficiency Improvements - March 2009
                        SqlCommand cmd = new SqlCommand("ID_Command_314", Conn);
                        cmd.CommandType = CommandType.StoredProcedure;
                        SqlParameter param = new SqlParameter("@TimeZone_ID", SqlDbType.SmallInt);
                        // Converting a short to Int16 does not change the value. The parameter is
                        // typed SmallInt to match the stored procedure.
                        param.Value = Convert.ToInt16(timezoneId);
                        cmd.Parameters.Add(param);

                        using (SqlDataReader r = cmd.ExecuteReader())
                        {
                            if (r.HasRows)
                            {
                                // Access Software Platform Proposal for Mercury Efficiency Improvements - March 2009
                                // Issues Mercury Command for each row the panel exists in
                                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                                while (r.Read())
                                {
                                    MERC_CMD_TIMEZONE_CONTROL cmd2 = new MERC_CMD_TIMEZONE_CONTROL();
                                    // Convert.ToInt16 throws when the column holds DBNull or a
                                    // value outside the short range. The whole call then ends in
                                    // the catch, and any batch already dispatched for earlier ids
                                    // is not undone.
                                    cmd2.SCP_Number = Convert.ToInt16(r["SCP_ID"]);
                                    cmd2.TimeZoneNumber = Convert.ToInt16(r["Mercury_TimeZone_Index"]);
                                    cmd2.Command = timezoneCommand;
                                    // The host computer comes from each row, not from a per-panel
                                    // lookup. Rows for the same time zone can therefore send to
                                    // different computers, one command per panel that uses it.
                                    sComputerName = Convert.ToString(r["ComputerName"]);
                                    MercuryCmd mercCmd = new MercuryCmd(cmd2.SCP_Number, MercuryCfgCmnd.AccessCmndTimezoneControl, cmd2, sComputerName);
                                    cmdMgr.Add(mercCmd);
                                }
                                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);

                                // This is set only when at least one time zone returned rows. An
                                // empty list, or ids with no matching rows, gives false without
                                // any error.
                                result = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        //
        // Notes from May 2004
        //
        // [13-01-2004] the index was made MERCURY based, which means its values can equal 0-7 and be valid
        //
        // this is an interim solution to issue 5084655.  It is based on the following conversations:
        // 
        // The problem is that it sends index + 1 for a value.  This is because (for worthless historical data model reasons) 
        // the GenuineLink stores a 1 based index, and adds 1 to stored value before sending to panel.
        //
        // FROM MERCURY: Also, since it is 13th it is treated as an All TimeZone, and will be active all the time.  We can change the 13th one to be used by other purposes though.
        // "BUG" It looks like it is running the 13th timezone which is always true.  I didn't think we encode acs software 
        // with a timezone of 0. (which is converted to 13) OR your panel firmware has been downloaded with an undocumented feature and is mapping the 
        // first time zone to the 13th.
        public bool TimeZoneControlCommand(short controllerId, short mercuryTimeZoneId, short timezoneCommand, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                // Unlike the other commands in this class, this one checks the lookup result and
                // builds nothing when the panel has no known host computer.
                if (GetPanelServiceComputer(controllerId, out sComputerName))
                {
                    MercuryCmdManager cmdMgr = new MercuryCmdManager();
                    MERC_CMD_TIMEZONE_CONTROL cmd = new MERC_CMD_TIMEZONE_CONTROL();
                    cmd.SCP_Number = controllerId; // controller/panel
                    // The stored index is zero based but the panel receives it one based, so an
                    // index of 0 goes out as 1 and 7 goes out as 8. The sum is an int, and
                    // Convert.ToInt16 throws OverflowException when mercuryTimeZoneId is 32767.
                    // That exception lands in the catch below like any other failure.
                    cmd.TimeZoneNumber = Convert.ToInt16(mercuryTimeZoneId + 1);
                    cmd.Command = timezoneCommand;
                    MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndTimezoneControl, cmd, sComputerName);
                    cmdMgr.Add(mercCmd);
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                }
                // This is true whenever nothing threw, even when the host lookup failed and no
                // command was sent at all. Callers cannot tell from it whether the panel was
                // reached.
                result = true; // We returned from the call
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        public bool ScpSetOfflineTimeCommand(short scpId, short offlineTime, System.AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                //// 20091104 SCP NUMBER IS MOVING TO INTEGER RANGE...REQUIRES EXTENSIVE BREAKING CHANGES IN STRUCTS TO GO TO 32 BIT
                //// FOR THE COMPANY LAUNCH, THIS WORKAROUND ONLY SUPPORTS SCP UP TO 0 - 32767
                //// LATER WE WILL FIX THE ISSUE FOR GREATER PANEL RANGE IF A CUSTOMER ASKS FOR THIS
                //// DONT CHANGE!! THIS CALL BREAKS ALL MANAGERS AND DEPENDANT PLUGINS
                GetPanelServiceComputer(scpId, out sComputerName);

                MERC_CMD_SCP_OFFLINE_TIME cmd = new MERC_CMD_SCP_OFFLINE_TIME();
                cmd.SCP_Number = scpId;
                // The offline time is sent as given, and this method does not check its range or
                // units.
                cmd.OfflineTime = offlineTime;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndScpOfflineTime, cmd, sComputerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                result = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 402
        public bool StatusRequestScpId(short scpId)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                // scpId is widened to int for the lookup. Its value does not change.
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);
                // With a null handler, the request waits for the panel's answer, and the return
                // value is that result.
                result = StatusRequestScpId(scpId, sComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 402
        public bool StatusRequestScpId(short scpId, string computerName)
        {
            // The caller supplies the host computer, so no lookup is done. Passing a wrong name
            // sends the request to the wrong computer.
            return StatusRequestScpId(scpId, computerName, null);
        }
        
        // Bug 22147 - this IAsi command is 402
        public bool StatusRequestScpId(short scpId, AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);
                // The handler is passed on as given, so a null here still gives a synchronous
                // request.
                result = StatusRequestScpId(scpId, sComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 402 (Executed under Installer 4014)
        // Bug 22147 - this IAsi command is (402) // SCP Connectivity Status 
        public bool StatusRequestScpId(short scpId, string computerName, AsyncCallback resultHandler)
        {
            bool result = false;

            try
            {
                MERC_CMD_SCPID_REQUEST cmd = new MERC_CMD_SCPID_REQUEST();
                cmd.SCP_Number = scpId;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndScpIdRequest, cmd, computerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                // This branch is the only place where the sync or async choice is made for the
                // status request overloads that route through here.
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);
                    result = cmdMgr.Success;
                }
                else
                {
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    // True means only that the request was started. The status itself arrives at
                    // resultHandler.
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 403
        public bool StatusRequestTransactionLog(short scpId)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);
                // The computer is looked up first and then the full overload runs synchronously.
                // An exception from either part is handled here once, and the inner overload
                // handles its own.
                result = StatusRequestTransactionLog(scpId, sComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 403
        public bool StatusRequestTransactionLog(short scpId, string computerName)
        {
            return StatusRequestTransactionLog(scpId, computerName, null);
        }

        // Bug 22147 - this IAsi command is 403
        public bool StatusRequestTransactionLog(short scpId, AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                // The lookup result is not checked, and the request is built with the name it
                // outputs.
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);

                result = StatusRequestTransactionLog(scpId, sComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (403) // SCP Transactions Number (All) 
        public bool StatusRequestTransactionLog(short scpId, string computerName, AsyncCallback resultHandler)
        {
            bool result = false;

            try
            {
                MERC_CMD_TRANSACTION_LOG_STATUS_REQUEST cmd = new MERC_CMD_TRANSACTION_LOG_STATUS_REQUEST();
                cmd.SCP_Number = scpId;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndTransactionLogStatusRequest, cmd, computerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);
                    // In synchronous mode, the return value reflects only the manager's Success
                    // after the wait or the 30000 timeout.
                    result = cmdMgr.Success;
                }
                else
                {
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 404
        public bool StatusRequestSioCommunicationsDriver(short scpId)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);
                // This takes the same route as the other status requests: host lookup, then the
                // full overload with no handler.
                result = StatusRequestSioCommunicationsDriver(scpId, sComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }       

        // Bug 22147 - this IAsi command is 404
        public bool StatusRequestSioCommunicationsDriver(short scpId, string computerName)
        {
            return StatusRequestSioCommunicationsDriver(scpId, computerName, null);
        }

        // Bug 22147 - this IAsi command is 404
        public bool StatusRequestSioCommunicationsDriver(short scpId, AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);
                result = StatusRequestSioCommunicationsDriver(scpId, sComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (404) Retrieves the SIO communications driver revision level and IDLE period for SCP.
        public bool StatusRequestSioCommunicationsDriver(short scpId, string computerName, AsyncCallback resultHandler)
        {
            bool result = false;

            try
            {
                MERC_CMD_SIO_DRIVER_STATUS_REQUEST cmd = new MERC_CMD_SIO_DRIVER_STATUS_REQUEST();
                cmd.SCP_Number = scpId;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndSioDriverStatusRequest, cmd, computerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);
                    // This is the synchronous result of the driver status request, after the 30000
                    // timeout at most.
                    result = cmdMgr.Success;
                }
                else
                {
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 405
        public bool StatusRequestSio(short scpId, short firstSio, short count)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);

                // firstSio and count are sent as given. This method does not check that the range
                // fits the panel.
                result = StatusRequestSio(scpId, firstSio, count, sComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }        

        // Bug 22147 - this IAsi command is 405
        public bool StatusRequestSio(short scpId, short firstSio, short count, string computerName)
        {
            return StatusRequestSio(scpId, firstSio, count, computerName, null);
        }

        // Bug 22147 - this IAsi command is 405
        public bool StatusRequestSio(short scpId, short firstSio, short count, AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);

                result = StatusRequestSio(scpId, firstSio, count, sComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (405) // SIO Ethernet Statuses 
        public bool StatusRequestSio(short scpId, short firstSio, short count, string computerName, AsyncCallback resultHandler)
        {
            bool result = false;

            try
            {
                MERC_CMD_SIO_STATUS_REQUEST cmd = new MERC_CMD_SIO_STATUS_REQUEST();
                cmd.SCP_Number = scpId;
                // First and Count are passed unchanged. A count of zero or a negative number still
                // goes to the panel.
                cmd.First = firstSio;
                cmd.Count = count;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndSioStatusRequest, cmd, computerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);
                    result = cmdMgr.Success;
                }
                else
                {
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 406
        public bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);

                // The range of monitor points is passed through as given, and the answer comes
                // back synchronously.
                result = StatusRequestMonitorPoint(scpId, firstMonitorPoint, count, sComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 406
        public bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count, string computerName)
        {
            return StatusRequestMonitorPoint(scpId, firstMonitorPoint, count, computerName, null);
        }

        // Bug 22147 - this IAsi command is 406
        public bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count, AsyncCallback resultHandler)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);

                result = StatusRequestMonitorPoint(scpId, firstMonitorPoint, count, sComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is (406) // Monitor Point Statuses 
        public bool StatusRequestMonitorPoint(short scpId, short firstMonitorPoint, short count, string computerName, AsyncCallback resultHandler)
        {
            bool result = false;

            try
            {
                MERC_CMD_MONITOR_POINT_STATUS_REQUEST cmd = new MERC_CMD_MONITOR_POINT_STATUS_REQUEST();
                cmd.SCP_Number = scpId;
                // First and Count are taken as they are, without any bounds check in this method.
                cmd.First = firstMonitorPoint;
                cmd.Count = count;
                MercuryCmd mercCmd = new MercuryCmd(cmd.SCP_Number, MercuryCfgCmnd.AccessCmndMonitorPointStatusRequest, cmd, computerName);
                MercuryCmdManager cmdMgr = new MercuryCmdManager();
                cmdMgr.Add(mercCmd);
                if (resultHandler == null)
                {
                    cmdMgr.SendCommandsGetResults(30000);
                    // The return value is the manager's Success only when there is no handler.
                    // Otherwise the method returns true right after dispatch.
                    result = cmdMgr.Success;
                }
                else
                {
                    cmdMgr.SendCommandsGetResultsAsync(30000, resultHandler);
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        // Bug 22147 - this IAsi command is 407
        public bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count)
        {
            bool result = false;
            string sComputerName = string.Empty;

            try
            {
                // The host computer is looked up first, and then the request goes to the overload
                // that takes the computer name, passing a null handler so it waits.
                GetPanelServiceComputer(Convert.ToInt32(scpId), out sComputerName);

                // The request is made synchronously. The return value is whatever that overload
                // reports, or false when the exception handler swallows an error.
                result = StatusRequestControlPoint(scpId, firstControlPoint, count, sComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return result;
        }

        #endregion

    }
}
