/*
 * Turns database rows into queued or returned panel commands: trigger configuration for one
 * controller, a control point action, and a monitor point setup, each read through a stored
 * procedure and packed into a MercuryCmd together with the computer name that serves the panel. It
 * also checks that a panel is known before it is used, starting its initialization when it isn't.
 * It starts one background worker when event services are lost, raises the availability event, and
 * passes authorization code requests straight to the ASM client. Errors are traced and given to
 * the shared exception handler, which decides whether they are rethrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using ConnectionState = System.Data.ConnectionState;
using System.Data.Linq;
using System.Data.SqlClient;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Plugins;
using TelmeVan.Premisys;

namespace TelmeVan.Access
{
    public partial class AccessSystemInterface : MarshalByRefObject, IAsi
    {
        #region Fields
        /// <summary>
        /// Static, so one map from int to string is shared by every instance of the class rather
        /// than held per object.
        /// </summary>
        private static readonly Dictionary<int, string> CachedGetPanelServiceComputer = new Dictionary<int, string>();
        #endregion
        #region Private Methods

        /// <summary>
        /// Returns true only when the panel's service computer was found and every trigger row was
        /// queued without a handled exception; a controller with no matching triggers still returns
        /// true.
        /// </summary>
        private Boolean TriggerConfig(Int32 controller, MercuryCmdManager commandManager)
        {
            bool retVal = false;
            string PanelAddress = string.Empty;

            try
            {
                // With no computer name found, nothing is queued and the method returns false.
                if (GetPanelServiceComputer(controller, out PanelAddress))
                {
                    using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        // Only local triggers count here: cross-controller triggers and those with
                        // no SCP_ID are filtered out, so one trigger maps to exactly this
                        // controller.
                        IQueryable<GlobalTrigger> r = db.GlobalTriggers.Where(triggers => triggers.IsCrossController == false && triggers.SCP_ID.HasValue && triggers.SCP_ID.Value == controller);

                        foreach (GlobalTrigger trigger in r)
                        {
                            // The stored procedure may return several rows per trigger, and each
                            // row becomes its own command below.
                            ISingleResult<ID_Command_117Result> triggerConfigResults = db.ID_Command_117(trigger.GlobalTrigger_ID);

                            foreach (ID_Command_117Result result in triggerConfigResults)
                            {
                                MERC_CMD_TRIGGER cmdTrigger = new MERC_CMD_TRIGGER();

                                cmdTrigger.Initalize();

                                // Nullable columns are stored as -1 when null, so a missing SCP_ID
                                // gives SCP_Number -1 rather than an exception.
                                cmdTrigger.SCP_Number = result.SCP_ID.GetValueOrDefault(-1);
                                cmdTrigger.TriggerNumber = result.SCP_Trigger_Index.GetValueOrDefault(-1);
                                cmdTrigger.Command = result.GlobalActionGroup_ID.GetValueOrDefault(-1);
                                cmdTrigger.ProcedureNumber = result.GlobalProcedure_ID.GetValueOrDefault(-1);
                                cmdTrigger.SourceType = result.SourceType_ID.GetValueOrDefault(-1);
                                cmdTrigger.SourceNumber = result.SourceItem_ID.GetValueOrDefault(-1);
                                cmdTrigger.TransactionType = result.TransactionType_ID.GetValueOrDefault(-1);
                                cmdTrigger.CodeMap[0] = result.CodeMap.GetValueOrDefault(-1);
                                cmdTrigger.Timezone = result.TimeZone_ID.GetValueOrDefault(-1);

                                cmdTrigger.Arguments[0] = result.Argument1.GetValueOrDefault(-1);
                                cmdTrigger.Arguments[1] = result.Argument2.GetValueOrDefault(-1);
                                cmdTrigger.Arguments[2] = result.Argument3.GetValueOrDefault(-1);
                                cmdTrigger.Arguments[3] = result.Argument4.GetValueOrDefault(-1);

                                switch (cmdTrigger.TransactionType)
                                {
                                    case (Int16)MercurySCPTransType.tranTypeCardID:
                                    case (Int16)MercurySCPTransType.tranTypeDblCardID:
                                    case (Int16)MercurySCPTransType.tranTypeI64CardID:

                                        // For the three card ID transaction types a third argument
                                        // of 0 is rewritten as -1; other types keep 0 as it came
                                        // from the row.
                                        if (cmdTrigger.Arguments[2] == 0)
                                        {
                                            cmdTrigger.Arguments[2] = -1;
                                        }

                                        break;

                                    default:
                                        break;
                                }

                                // Commands are appended in query order, trigger by trigger and row
                                // by row, all addressed to the computer name found above.
                                commandManager.Add(new MercuryCmd(controller, MercuryCfgCmnd.MCC_SCH_TRIGGER, cmdTrigger, PanelAddress));
                            }
                        }

                        retVal = true;
                    }

                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Handle decides the outcome: true rethrows to the caller, false swallows the
                // error and the method returns false.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }

            return retVal;

        }

        /// <summary>
        /// Builds one control point command from the shared _Connection and the first row of
        /// ID_Command_307. If that procedure returns no row, or a handled exception occurs, the
        /// caller gets a MercuryCmd built with no arguments, not null.
        /// </summary>
        private MercuryCmd BuildControlPointControl(int nControlPointID, ControlPointCommands Command, int nOnTime, int nOffTime, int nRepeatCount)
        {
            MercuryCmd newCmd = new MercuryCmd();
            try
            {
                MERC_CMD_CP_CONTROL cpCtrl = new MERC_CMD_CP_CONTROL();
                SqlCommand cmd = new SqlCommand("ID_Command_307", _Connection);

                // The shared connection is opened only when it isn't already open, but the finally
                // block below closes it in every case, so callers can't expect it to stay open
                // after this call.
                if (_Connection.State != ConnectionState.Open)
                {
                    _Connection.Open();
                }

                cmd.CommandType = CommandType.StoredProcedure;

                cmd.Parameters.Add(new SqlParameter("@ControlPoint_ID", SqlDbType.SmallInt));
                SqlParamHelper.SetInt(cmd.Parameters["@ControlPoint_ID"], nControlPointID);

                using (SqlDataReader rd = cmd.ExecuteReader())
                {
                    // Only the first row is read; any further rows are ignored.
                    bool bHasRow = rd.Read();
                    if (bHasRow == true)
                    {
                        cpCtrl.SCP_Number = Convert.ToInt16(rd["SCP_ID"]);
                        cpCtrl.ControlPointNumber = Convert.ToInt16(rd["Mercury_ControlPoint_Index"]);
                        cpCtrl.Command = (short)Command;
                        cpCtrl.OnTime = (short)nOnTime;
                        cpCtrl.OffTime = (short)nOffTime;
                        cpCtrl.RepeatCount = (short)nRepeatCount;
                        // The computer name is passed as read, without trimming, unlike the
                        // monitor point builder below.
                        newCmd = new MercuryCmd(Convert.ToInt16(rd["SCP_ID"]), MercuryCfgCmnd.MCC_CONTROLPOINT, cpCtrl, Convert.ToString(rd["ComputerName"]));
                    }


                }

                return newCmd;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            finally
            {
                // Runs on success, on a swallowed error and on a rethrow alike.
                if (_Connection.State != ConnectionState.Closed)
                {
                    _Connection.Close();
                }
            }

            // Reached only when an exception was handled without being rethrown.
            return newCmd;
        }

        /// <summary>
        /// Static, and uses its own connection built from the system connection string, so it does
        /// not touch the shared _Connection. Returns null when the procedure yields no row or a
        /// handled exception occurs.
        /// </summary>
        private static MercuryCmd BuildMonitorPointConfigFromDB(int nMonitorPointID)
        {
            MercuryCmd newCmd = null;

            try
            {
                using (SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = null;
                    MERC_CMD_MONITORPOINT monPtCfg = new MERC_CMD_MONITORPOINT();
                    string strComputerName = String.Empty;
                    if (cn.State != ConnectionState.Open)
                    {
                        cn.Open();
                    }
                    cmd = new SqlCommand("ID_Command_306", cn);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add("@MonitorPoint_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(cmd.Parameters["@MonitorPoint_ID"], nMonitorPointID);
                    using (SqlDataReader rd = cmd.ExecuteReader())
                    {
                        // Only the first row is used; with no row newCmd stays null.
                        if (rd.Read() == true)
                        {
                            // A NULL in any of these columns makes Convert.ToInt16 throw on
                            // DBNull, which lands in the catch below and leaves newCmd null unless
                            // the handler rethrows.
                            monPtCfg.SCP_Number = Convert.ToInt16(rd["SCP_ID"]);
                            monPtCfg.SIO_Number = Convert.ToInt16(rd["Mercury_SIO_Index"]);
                            monPtCfg.MonitorPointNumber = Convert.ToInt16(rd["Mercury_MonitorPoint_Index"]);
                            monPtCfg.InputPointNumber = Convert.ToInt16(rd["Mercury_Input_Index"]);
                            monPtCfg.LogFunctionCode = Convert.ToInt16(rd["LogFunctionCode_ID"]);
                            monPtCfg.MonitorPointMode = Convert.ToInt16(rd["MonitorPointMode_ID"]);
                            monPtCfg.EntryDelay = Convert.ToInt16(rd["Entry_Delay"]);
                            monPtCfg.ExitDelay = Convert.ToInt16(rd["Exit_Delay"]);
                            strComputerName = rd["ComputerName"].ToString().Trim();
                            newCmd = new MercuryCmd(monPtCfg.SCP_Number, MercuryCfgCmnd.MCC_MONITORPOINT, monPtCfg, strComputerName);

                        }

                        rd.Close();
                    }

                    cn.Close();
                }

            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }

            return newCmd;

        }

        /// <summary>
        /// Returns true when the panel's location already exists, or when a fresh initialization
        /// reports Success with bSND false; any other result, or a swallowed exception, returns
        /// false.
        /// </summary>
        private bool EnsurePanelIsPolledByASM(int nPanelNum)
        {
            bool fCall = false;

            try
            {
                //---- Poll if Location does not exist ----
                if (DoesLocationExist(nPanelNum) == false)
                {

                    //---- Initialize Panel() ----
                    bool bSND = false;
                    MercuryCmdManager mcmComposite = InitializePanel(nPanelNum, false, out bSND);
                    // Success alone is not enough: bSND set to true also makes the result false.
                    if (mcmComposite.Success == true && bSND == false)
                    {
                        fCall = true;

                    }

                }
                else
                {
                    // A known location is taken as already polled, so no initialization runs.
                    fCall = true;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }

            return fCall;
        }
        #endregion

        #region EventClientWorker methods

        /// <summary>
        /// Starts at most one worker: while _EcAval holds a thread, later notifications start
        /// nothing new. The thread is a background thread, so it will not keep the process running
        /// on its own.
        /// </summary>
        void _AccessEventClient_ServicesBecameUnavailable(object sender, EventArgs e)
        {
            if (_EcAval == null)
            {
                _EcAval = new Thread(EventClientConnectionStateWorker);
                _EcAval.IsBackground = true;
                _EcAval.Name = "Event Client Connection State Worker";
                _EcAval.Start();
            }
        }

        /// <summary>
        /// Does nothing when no handler is subscribed; otherwise passes the availability flag to
        /// every subscriber, with this object as the sender.
        /// </summary>
        protected void OnEventClientAvailability(bool IsAvaliable)
        {
            try
            {
                if (EventClientAvailability != null)
                {
                    EventClientAvailability(this, IsAvaliable);

                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // The handler's result is ignored here, so a subscriber's exception is traced and
                // handled but never rethrown to whoever raised the event.
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        #endregion

        #region Encrypted Panel Firmware Commands

        /// <summary>
        /// Passes every argument unchanged to ASMClient and returns its result as is; no checking
        /// or conversion happens here.
        /// </summary>
        public long MakeAuthCode(OEMIOType ioType, int oemCode, long mercuryAuthorizationCode, OEMAuthProductID productId, long nSerialNumber, string computerPanelServiceRunning)
        {
            return ASMClient.MakeAuthCode(ioType, oemCode, mercuryAuthorizationCode, productId, nSerialNumber, computerPanelServiceRunning);
        }

        #endregion

    }

}
