/*
 * Sends status-request commands to panels for control points, ACRs, timezones, user tags, monitor
 * point groups and access areas, and holds the helpers those requests and panel control rely on.
 * Each request fills a command structure with the SCP number and, where used, a first index and
 * count. It wraps that in a MercuryCmd addressed to the computer that services the panel and sends
 * it through a fresh MercuryCmdManager. Overloads without a computer name look it up through
 * GetPanelServiceComputer, which caches SCP-to-computer names. Timezone and access-area requests
 * first turn a source ID into a mercury index with a stored procedure. Other helpers check attach
 * and online state through ASMClient, wait for a wanted online state, send control commands, and
 * read panel rows from the database.
 */
using System;
using System.Data;
using ConnectionState = System.Data.ConnectionState;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using TelmeVan.Services;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Extensions;
using TelmeVan.Data.SqlClient;
using TelmeVan.Configuration;
using System.Diagnostics;

namespace TelmeVan.Access
{
    public partial class AccessSystemInterface : MarshalByRefObject, IAsi
    {
        /// <summary>
        /// Looks up the servicing computer for the panel, then hands off to the five-argument
        /// overload. The lookup's boolean result is not consulted; whatever name it writes is
        /// passed on as is.
        /// </summary>
        public bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count, AsyncCallback resultHandler)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out ComputerName);
                Requested = StatusRequestControlPoint(scpId, firstControlPoint, count, ComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Handle decides whether the exception escapes. When it returns false, the method
                // falls through and returns the false set at the start.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Passing a null handler makes the core overload take its blocking path, so the caller
        /// gets the manager's Success flag.
        /// </summary>
        public bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count, string computerName)
        {
            return StatusRequestControlPoint(scpId, firstControlPoint, count, computerName, null);
        }

        /// <summary>
        /// Core control-point request. The arguments are copied into the command unchanged, so
        /// scpId 3, firstControlPoint 10 and count 5 yield SCP_Number 3, First 10, Count 5, sent to
        /// computerName. A null resultHandler means send and wait; otherwise the send is started
        /// and the handler receives the outcome.
        /// </summary>
        public bool StatusRequestControlPoint(short scpId, short firstControlPoint, short count, string computerName, AsyncCallback resultHandler)
        {
            bool Requested = false;

            try
            {
                MERC_CMD_CONTROL_POINT_STATUS_REQUEST mercCmd = new MERC_CMD_CONTROL_POINT_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                mercCmd.First = firstControlPoint;
                mercCmd.Count = count;

                // The command carries the panel number, the command code, the payload structure
                // and the target computer. A new manager is built for every call, so no state is
                // shared between requests.
                MercuryCmd cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_CONTROL_POINTS, mercCmd, computerName);
                MercuryCmdManager cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);
                if (resultHandler == null)
                {
                    cmdMan.SendCommandsGetResults(30000);
                    Requested = cmdMan.Success;
                }
                else
                {
                    // In this branch, true only means the asynchronous send was started without an
                    // exception, not that the panel answered. The result reaches resultHandler.
                    cmdMan.SendCommandsGetResultsAsync(30000, resultHandler);
                    Requested = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }


        /// <summary>
        /// Synchronous ACR request that resolves the servicing computer first and passes a null
        /// handler to the core overload.
        /// </summary>
        public bool StatusRequestAcr(short scpId, short firstAcr, short count)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out ComputerName);
                Requested = StatusRequestAcr(scpId, firstAcr, count, ComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Caller supplies the computer name, so no lookup happens. A null handler keeps the call
        /// blocking.
        /// </summary>
        public bool StatusRequestAcr(short scpId, short firstAcr, short count, string computerName)
        {
            return StatusRequestAcr(scpId, firstAcr, count, computerName, null);
        }

        /// <summary>
        /// Asynchronous ACR request. It resolves the computer, then the core overload returns true
        /// once the send has been started.
        /// </summary>
        public bool StatusRequestAcr(short scpId, short firstAcr, short count, AsyncCallback resultHandler)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out ComputerName);
                Requested = StatusRequestAcr(scpId, firstAcr, count, ComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Core ACR request. It works like the control-point version but uses the ACR status
        /// command code. As there, the synchronous path returns Success and the asynchronous path
        /// returns true after dispatch.
        /// </summary>
        public bool StatusRequestAcr(short scpId, short firstAcr, short count, string computerName, AsyncCallback resultHandler)
        {
            bool Requested = false;

            try
            {
                MERC_CMD_ACR_STATUS_REQUEST mercCmd = new MERC_CMD_ACR_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                mercCmd.First = firstAcr;
                mercCmd.Count = count;

                var cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_ACR, mercCmd, computerName);
                var cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);
                if (resultHandler == null)
                {
                    cmdMan.SendCommandsGetResults(30000);
                    Requested = cmdMan.Success;
                }
                else
                {
                    cmdMan.SendCommandsGetResultsAsync(30000, resultHandler);
                    Requested = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Sends several ready-made commands through one manager in a single call. The manager's
        /// one Success flag is returned for the whole list. A null list throws inside the try on
        /// the foreach and goes to the exception handler.
        /// </summary>
        public bool StatusRequestAcr(List<MercuryCmd> mercCmdList, string computerName, AsyncCallback resultHandler)
        {
            bool Requested = false;

            try
            {
                var cmdMan = new MercuryCmdManager();
                foreach (var mCmd in mercCmdList)
                {
                    cmdMan.Add(mCmd);
                }
                // Same split as the single-command overloads: a null handler waits for results,
                // otherwise the batch is sent asynchronously and true is returned.
                if (resultHandler == null)
                {
                    cmdMan.SendCommandsGetResults(30000);
                    Requested = cmdMan.Success;
                }
                else
                {
                    cmdMan.SendCommandsGetResultsAsync(30000, resultHandler);
                    Requested = true;
                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Blocking form of the timezone request; the null handler selects the synchronous path.
        /// </summary>
        public bool StatusRequestTimezone(short scpId, short firstTimezone, short count)
        {
            return StatusRequestTimezone(scpId, firstTimezone, count, null);
        }

        /// <summary>
        /// Timezone request addressed by source ID. The stored procedure ID_Status_408_TzIndex maps
        /// (scpId, firstTimezone) to a mercury index, and that index becomes First. Only the
        /// starting ID is translated; count is sent unchanged and applies from the translated
        /// index. The servicing computer is resolved after the database call.
        /// </summary>
        public bool StatusRequestTimezone(short scpId, short firstTimezone, short count, AsyncCallback resultHandler)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                short firstMercuryIndex = -1;
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Get a mercury index for the given source ID
                    using (SqlCommand sqlCmd = new SqlCommand("ID_Status_408_TzIndex", sqlConn))
                    {
                        sqlCmd.CommandType = CommandType.StoredProcedure;

                        // Add SCP_ID parameter
                        SqlParameter parm = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                        parm.Value = scpId;
                        sqlCmd.Parameters.Add(parm);

                        // Add Source_ID parameter
                        parm = new SqlParameter("@Source_ID", SqlDbType.SmallInt);
                        parm.Value = firstTimezone;
                        sqlCmd.Parameters.Add(parm);

                        // Add return value parm
                        parm = new SqlParameter("@Mercury_Index", SqlDbType.SmallInt);
                        // Output parameter. Its Value is filled only after ExecuteNonQuery has
                        // run.
                        parm.Direction = ParameterDirection.Output;
                        sqlCmd.Parameters.Add(parm);

                        // Open the connection
                        sqlConn.Open();

                        // Execute the stored procedure
                        sqlCmd.ExecuteNonQuery();

                        // parm still refers to the last parameter added, @Mercury_Index, so this
                        // reads the procedure's output rather than an input.
                        firstMercuryIndex = SqlParamHelper.GetShort(parm.Value);
                    }
                }

                // Now that we have the mercury index, we can set up the mercCmd structure
                MERC_CMD_TIMEZONE_STATUS_REQUEST mercCmd = new MERC_CMD_TIMEZONE_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                mercCmd.First = firstMercuryIndex;
                mercCmd.Count = count;
                // scpId widens from short to int for the lookup.
                GetPanelServiceComputer(scpId, out ComputerName);
                var cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_TIMEZONES, mercCmd, ComputerName);
                var cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);
                if (resultHandler == null)
                {
                    cmdMan.SendCommandsGetResults(30000);
                    Requested = cmdMan.Success;
                }
                else
                {
                    cmdMan.SendCommandsGetResultsAsync(30000, resultHandler);
                    Requested = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Variant for callers who already hold the mercury index, so the database translation is
        /// skipped. This overload has no callback and always waits for results.
        /// </summary>
        public bool StatusRequestTimezoneMercuryIndex(short scpId, short firstTimezoneMercuryIndex, short count)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                var mercCmd = new MERC_CMD_TIMEZONE_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                mercCmd.First = firstTimezoneMercuryIndex;
                mercCmd.Count = count;
                GetPanelServiceComputer(scpId, out ComputerName);
                var cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_TIMEZONES, mercCmd, ComputerName);
                var cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);
                cmdMan.SendCommandsGetResults(30000);
                Requested = cmdMan.Success;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// User-tag request for the whole panel: the command takes only the SCP number, with no
        /// first index or count. Resolves the computer, then sends synchronously.
        /// </summary>
        public bool StatusRequestUserTag(short scpId)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out ComputerName);
                Requested = StatusRequestUserTag(scpId, ComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Caller supplies the computer name; the null handler keeps the call blocking.
        /// </summary>
        public bool StatusRequestUserTag(short scpId, string computerName)
        {
            return StatusRequestUserTag(scpId, computerName, null);
        }

        /// <summary>
        /// Asynchronous user-tag request after resolving the servicing computer.
        /// </summary>
        public bool StatusRequestUserTag(short scpId, AsyncCallback resultHandler)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out ComputerName);
                Requested = StatusRequestUserTag(scpId, ComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Core user-tag request. Only SCP_Number is set on the payload before it is wrapped and
        /// sent.
        /// </summary>
        public bool StatusRequestUserTag(short scpId, string computerName, AsyncCallback resultHandler)
        {
            bool Requested = false;

            try
            {
                MERC_CMD_USERTAG_STATUS_REQUEST mercCmd = new MERC_CMD_USERTAG_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                var cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_USERTAG, mercCmd, computerName);
                var cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);

                if (resultHandler == null)
                {
                    cmdMan.SendCommandsGetResults(30000);
                    Requested = cmdMan.Success;
                }
                else
                {
                    cmdMan.SendCommandsGetResultsAsync(30000, resultHandler);
                    Requested = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Synchronous monitor point group request that resolves the servicing computer first.
        /// </summary>
        public bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out ComputerName);
                Requested = StatusRequestMonitorPointGroup(scpId, firstMpg, count, ComputerName, null);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Caller-supplied computer name with a blocking send.
        /// </summary>
        public bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count, string computerName)
        {
            return StatusRequestMonitorPointGroup(scpId, firstMpg, count, computerName, null);
        }

        /// <summary>
        /// Asynchronous monitor point group request after the computer lookup.
        /// </summary>
        public bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count, AsyncCallback resultHandler)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                GetPanelServiceComputer(Convert.ToInt32(scpId), out ComputerName);
                Requested = StatusRequestMonitorPointGroup(scpId, firstMpg, count, ComputerName, resultHandler);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Core monitor point group request. firstMpg and count pass into First and Count
        /// unchanged, with the same sync and async split as the other core overloads.
        /// </summary>
        public bool StatusRequestMonitorPointGroup(short scpId, short firstMpg, short count, string computerName, AsyncCallback resultHandler)
        {
            bool Requested = false;

            try
            {
                MERC_CMD_MONITOR_POINT_GROUP_STATUS_REQUEST mercCmd = new MERC_CMD_MONITOR_POINT_GROUP_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                mercCmd.First = firstMpg;
                mercCmd.Count = count;
                var cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_MONITOR_POINT_GROUPS, mercCmd, computerName);
                var cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);

                if (resultHandler == null)
                {
                    cmdMan.SendCommandsGetResults(30000);
                    Requested = cmdMan.Success;
                }
                else
                {
                    cmdMan.SendCommandsGetResultsAsync(30000, resultHandler);
                    Requested = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Blocking form of the access-area request.
        /// </summary>
        public bool StatusRequestAccessArea(short scpId, short firstAccessArea, short count)
        {
            return StatusRequestAccessArea(scpId, firstAccessArea, count, null);
        }

        /// <summary>
        /// Access-area request addressed by source ID. An scpId of -1 returns false at once, before
        /// any database or panel work. Otherwise ID_Status_412_AccessAreaIndex translates the first
        /// access area to a mercury index, and the command is sent like the timezone request.
        /// </summary>
        public bool StatusRequestAccessArea(short scpId, short firstAccessArea, short count, AsyncCallback resultHandler)
        {
            if (scpId == -1)
                return false;

            bool Requested = false;
            string ComputerName = string.Empty;
            try
            {
                short firstMercuryIndex = -1;
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Get a mercury index for the given source ID
                    using (SqlCommand sqlCmd = new SqlCommand("ID_Status_412_AccessAreaIndex", sqlConn))
                    {
                        sqlCmd.CommandType = CommandType.StoredProcedure;

                        // Add SCP_ID parameter
                        SqlParameter parm = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                        parm.Value = scpId;
                        sqlCmd.Parameters.Add(parm);

                        // Add Source_ID parameter
                        parm = new SqlParameter("@Source_ID", SqlDbType.SmallInt);
                        parm.Value = firstAccessArea;
                        sqlCmd.Parameters.Add(parm);

                        // Add return value parm
                        parm = new SqlParameter("@Mercury_Index", SqlDbType.SmallInt);
                        parm.Direction = ParameterDirection.Output;
                        sqlCmd.Parameters.Add(parm);

                        // Open the connection
                        sqlConn.Open();

                        // Execute the stored procedure
                        sqlCmd.ExecuteNonQuery();

                        // As in the timezone request, parm is the @Mercury_Index output parameter
                        // at this point.
                        firstMercuryIndex = SqlParamHelper.GetShort(parm.Value);
                    }
                }

                // Now that we have the mercury index, we can set up the mercCmd structure
                MERC_CMD_ACCESS_AREA_STATUS_REQUEST mercCmd = new MERC_CMD_ACCESS_AREA_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                mercCmd.First = firstMercuryIndex;
                mercCmd.Count = count;
                GetPanelServiceComputer(scpId, out ComputerName);
                var cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_ACCESS_AREAS, mercCmd, ComputerName);
                var cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);

                if (resultHandler == null)
                {
                    cmdMan.SendCommandsGetResults(30000);
                    Requested = cmdMan.Success;
                }
                else
                {
                    cmdMan.SendCommandsGetResultsAsync(30000, resultHandler);
                    Requested = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Access-area variant taking a mercury index directly. It skips the stored procedure and
        /// has no -1 guard. It always sends synchronously.
        /// </summary>
        public bool StatusRequestAccessAreaMercuryIndex(short scpId, short firstAccessAreaMercuryIndex, short count)
        {
            bool Requested = false;
            string ComputerName = string.Empty;

            try
            {
                var mercCmd = new MERC_CMD_ACCESS_AREA_STATUS_REQUEST();
                mercCmd.SCP_Number = scpId;
                mercCmd.First = firstAccessAreaMercuryIndex;
                mercCmd.Count = count;
                GetPanelServiceComputer(scpId, out ComputerName);
                var cmd = new MercuryCmd(mercCmd.SCP_Number, MercuryCfgCmnd.MERC_STATUS_REQUEST_ACCESS_AREAS, mercCmd, ComputerName);
                var cmdMan = new MercuryCmdManager();
                cmdMan.Add(cmd);
                cmdMan.SendCommandsGetResults(30000);
                Requested = cmdMan.Success;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Requested;
        }

        /// <summary>
        /// Returns true only when every check passes in order: a computer name is found, ASMClient
        /// exists and is available, the attach status is not PANEL_NOT_ATTACHED, and the online
        /// status is not PANEL_OFFLINE. Any other enum value counts as attached or online. A
        /// handled exception leaves the result false.
        /// </summary>
        private bool IsAttachedAndOnline(int Panel)
        {
            bool Status = false;
            try
            {
                string computerName;
                if (GetPanelServiceComputer(Panel, out computerName))
                {
                    if (ASMClient != null && ASMClient.IsAvailable)
                    {
                        AttachStatus attachStatus = ASMClient.IsPanelAttached(Panel, computerName);
                        if (attachStatus != AttachStatus.PANEL_NOT_ATTACHED)
                        {
                            OnlineStatus onlineStatus = ASMClient.IsPanelOnline(Panel, computerName);
                            if (onlineStatus != OnlineStatus.PANEL_OFFLINE)
                            {
                                Status = true;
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
            return Status;
        }

        /// <summary>
        /// Maps an SCP to the computer name of its channel, caching the result. On a cache miss the
        /// query joins SCPs to Channels on the same SITE_ID, where the channel is either the
        /// panel's channel or its redundant channel. The query has no ordering, so when both match,
        /// whichever row comes first is used. The return value is whether the cache now holds the
        /// SCP.
        /// </summary>
        public bool GetPanelServiceComputer(int scpId, out string computerName)
        {
            computerName = string.Empty;

            if (!CachedGetPanelServiceComputer.ContainsKey(scpId))
            {
                try
                {
                    string channelComputerName;
                    using (var db = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        channelComputerName =
                            (from scp in db.SCPs
                             from channel in db.Channels
                             where scp.SITE_ID == channel.SITE_ID && (scp.Channel_ID == channel.Channel_ID || scp.RedundantChannel_ID == channel.Channel_ID)
                             where scp.SCP_ID == scpId
                             select channel.ComputerName).FirstOrDefault();
                    }

                    // Only a found name is cached. A panel with no matching channel is queried
                    // again on every call and yields false.
                    if (channelComputerName != null)
                    {
                        // The second ContainsKey inside the lock keeps two threads that both
                        // missed from adding the same key twice.
                        lock (CachedGetPanelServiceComputer)
                        {
                            // check again since another thread might beat us to it
                            if (!CachedGetPanelServiceComputer.ContainsKey(scpId))
                                CachedGetPanelServiceComputer.Add(scpId, channelComputerName);
                        }
                    }
                }
                catch (Exception ex)
                {
                    ex.WriteToTrace();
                    if (AppContext.One.ExHandler.Handle(ex))
                        throw;
                }
            }

            return CachedGetPanelServiceComputer.TryGetValue(scpId, out computerName);
        }

        /// <summary>
        /// Runs a panel-scoped stored procedure on the shared _Connection, opening it first if it
        /// is not open. The reader comes back through sqlDr, and the caller must read and close it.
        /// The connection is left open afterwards. Pass is true only if ExecuteReader returned
        /// without throwing.
        /// </summary>
        private bool ExecuteStoredProcedure(string sStoredProcedureName, int Panel, ref SqlDataReader sqlDr)
        {
            bool Pass = false;

            try
            {
                SqlCommand sqlCmd = null;

                if (_Connection.State != ConnectionState.Open)
                {
                    _Connection.Open();
                }

                sqlCmd = new SqlCommand(sStoredProcedureName, _Connection);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(new SqlParameter("@SCP_ID", SqlDbType.SmallInt));
                SqlParamHelper.SetInt(sqlCmd.Parameters["@SCP_ID"], Panel);
                sqlDr = sqlCmd.ExecuteReader();

                Pass = true;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return Pass;
        }

        /// <summary>
        /// Reports event-client availability while it is down. Each pass reports the current state
        /// and then waits up to MAX_AVAILABILITY_TIMEOUT. The local event is never signalled, so
        /// WaitOne acts as a sleep. Once the client is available, one final report is made.
        /// </summary>
        void EventClientConnectionStateWorker()
        {
            AutoResetEvent waiter = new AutoResetEvent(false);
            while (!EventClient.IsAvailable)
            {
                OnEventClientAvailability(EventClient.IsAvailable);
                waiter.WaitOne(MAX_AVAILABILITY_TIMEOUT, false);
            }
            OnEventClientAvailability(EventClient.IsAvailable);
            // Cleared only after the final availability report has been made.
            _EcAval = null;
        }

        /// <summary>
        /// Sends one control command and waits for the result. The checks short-circuit in order:
        /// ASMClient present and available, EnsurePanelIsPolledByASM, then IsAttachedAndOnline. If
        /// any fails, nothing is sent and false is returned. The result of Handle is ignored, so
        /// exceptions never escape.
        /// </summary>
        private bool SendControlCommand(MercuryCmd mercCommand, int nTimeout)
        {
            bool success = false;
            try
            {
                MercuryCmdManager mercCmdMan = new MercuryCmdManager();
                if (ASMClient != null && ASMClient.IsAvailable && EnsurePanelIsPolledByASM(mercCommand.PanelNumber) && IsAttachedAndOnline(mercCommand.PanelNumber))
                {
                    mercCmdMan.Add(mercCommand);
                    mercCmdMan.SendCommandsGetResults(nTimeout);
                    success = mercCmdMan.Success;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return success;
        }

        /// <summary>
        /// Asynchronous form. ASMClient is checked only inside IsAttachedAndOnline, after
        /// EnsurePanelIsPolledByASM has run. True means the send was started. Exceptions are always
        /// swallowed after handling.
        /// </summary>
        private bool SendControlCommandAsync(MercuryCmd mercCommand, int nTimeout, AsyncCallback callBack)
        {
            bool success = false;
            try
            {
                MercuryCmdManager mercCmdMan = new MercuryCmdManager();
                if (EnsurePanelIsPolledByASM(mercCommand.PanelNumber) && IsAttachedAndOnline(mercCommand.PanelNumber))
                {
                    mercCmdMan.Add(mercCommand);
                    mercCmdMan.SendCommandsGetResultsAsync(nTimeout, callBack);
                    success = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return success;
        }

        /// <summary>
        /// Polls the panel until its online state equals Online or the time limit passes. For
        /// example, with Timeout 5000 and Online false, it checks, waits MAX_WAIT and repeats until
        /// IsPanelOnline reports PANEL_OFFLINE or 5000 ms have elapsed. At least one check happens
        /// even when Timeout is zero. An unattached panel only writes trace lines and returns
        /// false.
        /// </summary>
        public bool MatchPanelOnlineStatus(int Panel, int Timeout, bool Online)
        {
            bool Success = false;
            try
            {
                // Despite its name, startTime is the deadline: the current time plus Timeout
                // milliseconds.
                DateTime startTime = DateTime.Now.AddMilliseconds(Timeout);
                AutoResetEvent waitingObj = new AutoResetEvent(false);
                string computerName = string.Empty;
                if (ASMClient != null && ASMClient.IsAvailable && GetPanelServiceComputer(Panel, out computerName))
                {
                    AttachStatus attachStatus = ASMClient.IsPanelAttached(Panel, computerName);
                    if (attachStatus != AttachStatus.PANEL_NOT_ATTACHED)
                    {
                        while (!Success)
                        {
                            OnlineStatus onlineStatus = ASMClient.IsPanelOnline(Panel, computerName);
                            bool bOnline = false;
                            // Any status other than PANEL_OFFLINE counts as online.
                            if (onlineStatus != OnlineStatus.PANEL_OFFLINE)
                            {
                                bOnline = true;
                            }
                            else
                            {
                                bOnline = false;
                            }
                            if (bOnline.Equals(Online))
                            {
                                Success = true;
                                break;
                            }
                            // The deadline is checked after the status, so a match found at the
                            // last moment still counts as success.
                            if (startTime.CompareTo(DateTime.Now) < 0)
                                break;

                            // The event is never set, so this simply waits MAX_WAIT between polls.
                            waitingObj.WaitOne(MAX_WAIT, false);
                        }
                    }
                    else
                    {
                        Trace.WriteLine("The panel is not attached!");
                        Trace.WriteLine("Attachment Status:" + attachStatus.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return Success;
        }

        /// <summary>
        /// Packs each byte pair into a short using BitConverter, which reads in the machine's byte
        /// order. An odd trailing byte is dropped: 5 bytes fill shorts[0] from bytes 0 and 1 and
        /// shorts[1] from bytes 2 and 3, and byte 4 is ignored. shorts must hold at least
        /// bytes.Length / 2 items.
        /// </summary>
        static void ByteArrayToShortArray(byte[] bytes, short[] shorts)
        {
            for (int i = 0; i < (bytes.GetLength(0) / 2); i++)
            {
                shorts[i] = BitConverter.ToInt16(bytes, i * 2);
            }
        }

        static SqlCommand SqlConfigCmd(string StoredProcedure, int Panel)
        {
            SqlCommand SqlCfg = new SqlCommand(StoredProcedure);
            SqlCfg.CommandType = CommandType.StoredProcedure;
            SqlParameter p = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
            SqlParamHelper.SetInt(p, Panel);
            SqlCfg.Parameters.Add(p);

            return SqlCfg;
        }

        private static List<int> GetAttachedPanelIDList(short nChannelID)
        {
            List<int> panelList = new List<int>();
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand sqlCmd = new SqlCommand("ID_SCPRead", sqlConn);
                    sqlCmd.CommandType = CommandType.StoredProcedure;
                    SqlParameter parm = new SqlParameter("@SCP_ID", SqlDbType.Int);
                    parm.Value = DBNull.Value;
                    sqlCmd.Parameters.Add(parm);
                    // The short channel ID goes in as an Int parameter named @Channel_ID through
                    // the helper.
                    SqlParamHelper.SetInt(sqlCmd.Parameters, nChannelID, "@Channel_ID", SqlDbType.Int);
                    parm = new SqlParameter("@SITE_ID", SqlDbType.Int);
                    parm.Value = DBNull.Value;
                    sqlCmd.Parameters.Add(parm);

                    sqlConn.Open();
                    using (SqlDataReader sqlReader = sqlCmd.ExecuteReader())
                    {
                        while (sqlReader.Read())
                        {
                            panelList.Add(SqlParamHelper.GetInt(sqlReader["SCP_ID"]));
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

            return panelList;
        }
    }
}
