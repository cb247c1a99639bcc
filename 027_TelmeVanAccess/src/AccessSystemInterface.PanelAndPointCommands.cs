using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Licensing.Components;
using TelmeVan.Premisys;
using TelmeVan.Runtime;
using TelmeVan.Services;

namespace TelmeVan.Access
{
	public partial class AccessSystemInterface : MarshalByRefObject, IAsi
	{
		#region DB Helper Methods

		/// <summary>
		/// This method resets the panels date and time to the computers date and time.
		/// </summary>
		/// <param name="Panel">The Panel database ID of the panel to update.</param>
		/// <returns>True if the date and time succeeded. False otherwise.</returns>
		public bool SetPanelDateTime(int Panel)
		{
			// The result is false unless the computer lookup succeeds and the panel confirms the
			// time command. Exceptions are passed to the handler and never rethrown.
			bool bResult = false;

			try
			{
				// Only the panel number is set on this struct here. The time it carries is
				// whatever the struct or MercuryCmd supplies.
				MERC_CMD_TIME stCmd = new MERC_CMD_TIME();
                string cPanelServiceComputer = String.Empty;

                if (GetPanelServiceComputer(Panel, out cPanelServiceComputer))
                {
					stCmd.SCP_Number = (short)Panel;

                    //Use the SCP_CmndCode to store the command type
                    MercuryCmd merCmd = new MercuryCmd(Panel, MercuryCfgCmnd.SetSCPDateAndTime302, stCmd,cPanelServiceComputer);

                    //Synchronous send
                    bResult = SendControlCommand(merCmd, 30000);
                }
    
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}

			return bResult;
		}


		/// <summary>
		/// This method resets the panel.
		/// </summary>
		/// <param name="Panel">The Panel database ID of the panel to reset.</param>
		/// <returns>True if the panel was restarted. False otherwise.</returns>
		public bool ResetPanel(int Panel)
		{
			// The result reports only whether the reset command was confirmed. The offline wait
			// that follows does not change it.
			bool bResult = false;

			try
			{
				MERC_CMD_RESET stCmd = new MERC_CMD_RESET();
                string cPanelServiceComputer = String.Empty;

                if (GetPanelServiceComputer(Panel, out cPanelServiceComputer))
                {
					stCmd.SCP_Number = (short)Panel;

                    //Use the SCP_CmndCode to store the command type
                    MercuryCmd merCmd = new MercuryCmd(Panel, MercuryCfgCmnd.ResetPanelWrite301, stCmd,cPanelServiceComputer);

                    //Synchronous send
                    bResult = SendControlCommand(merCmd,30000);

                    // After a confirmed reset, this waits up to 30000 for the panel to drop
                    // offline so callers see it go down before acting on it again. The result of
                    // that wait is not used.
                    if (bResult)
                        WaitForPanelOffline(Panel, 30000);

				}
    
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}

			return bResult;
		}

		#endregion DB Helper Methods

        /// <summary>
        /// Watches for panel to be online or offline depending on bWaitForOnline until Timeout has expired.
        /// </summary>
        /// <param name="nPanelId">The Panel database ID of the panel to watch.</param>
        /// <param name="nSecondsToWait">Timeout in seconds.</param>
        /// <param name="bWaitForOnline">True to watch for panel to be online. False to watch for panel to be offline.</param>
        /// <returns>True if panel reaches desired state within Timeout. False otherwise.</returns>
        private bool WaitForPanelStateChange(int nPanelId, int nSecondsToWait, bool bWaitForOnline)
        {
            Boolean result = false;
            try
            {
                // Nothing ever signals this event, so WaitOne below acts only as a timed pause
                // between polls.
                AutoResetEvent resetEvent = new AutoResetEvent(false);
                // The deadline is fixed once, before the first poll, so slow IsPanelOnline calls
                // count against the same budget. For example, 30 seconds from 10:00:00 ends at
                // 10:00:30 however many polls run.
                DateTime timeOut = DateTime.Now.AddSeconds(nSecondsToWait);
                Boolean bTimedOut = false;
                String computer;

                if (GetPanelServiceComputer(nPanelId, out computer))
                {
                    if (bWaitForOnline)
                    {
                        // Any mode other than Offline counts as online, so the loop ends as soon
                        // as the panel reports any such mode.
                        while ((MonitorPointMode)ASMClient.IsPanelOnline(nPanelId, computer) == MonitorPointMode.Offline)
                        {
                            resetEvent.WaitOne(MAX_WAIT, false);
                            if (timeOut.CompareTo(DateTime.Now) < 0)
                            {
                                bTimedOut = true;
                                break;
                            }
                        }
                    }
                    else
                    {
                        // Any mode other than Offline keeps this loop going, so it ends only on an
                        // explicit Offline report.
                        while ((MonitorPointMode)ASMClient.IsPanelOnline(nPanelId, computer) != MonitorPointMode.Offline)
                        {
                            resetEvent.WaitOne(MAX_WAIT, false);
                            if (timeOut.CompareTo(DateTime.Now) < 0)
                            {
                                bTimedOut = true;
                                break;
                            }
                        }
                    }
                }
                // The result is true both when the state was reached and when the computer lookup
                // failed. Only an expired deadline gives false.
                if (!bTimedOut) result = true;
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                throw;
            }
            return result;
        }

		
		/// <summary>
		/// Waits for a certain panel online status
		/// </summary>
		/// <param name="Panel">The Panel database ID of the panel to reset.</param> 
		/// <param name="Timeout">The amount of time to wait in milliseconds</param> 
		/// <returns>True if the requested status was achieed. False otherwise</returns>
        public bool WaitForPanelOnline(int Panel, int Timeout)
		{
			// Timeout is in milliseconds here, while WaitForPanelStateChange takes seconds.
			// Convert units before swapping one call for the other.
			return MatchPanelOnlineStatus(Panel, Timeout, true);
		}

		/// <summary>
		/// Waits for a certain panel offline status
		/// </summary>
		/// <param name="Panel">The Panel database ID of the panel to reset.</param> 
		/// <param name="Timeout">The amount of time to wait in milliseconds</param>
		/// <returns>True if the requested status was achieved. False otherwise</returns>
		public bool WaitForPanelOffline(int Panel, int Timeout)
		{
			return MatchPanelOnlineStatus(Panel, Timeout, false);
		}

		#region public client functions
		
		/// <summary>
		/// Starts or ends transaction polling for the specificed panel
		/// </summary>
		/// <param name="nPanel">The panel database ID for the panel</param>
		/// <param name="bEnableTransactions">True to enable transaction polling, false to end it</param>
		public void TransactionPollingControl(int nPanel, bool bEnableTransactions)
		{
			// Nothing is sent when the computer lookup fails, when ASMClient is missing or not
			// available, or when the panel reports Offline. All of these return silently.
			// Exceptions are rethrown only when the handler asks for it.
			try
			{
                string cPanelServiceComputer = String.Empty;
                if (GetPanelServiceComputer(nPanel, out cPanelServiceComputer) && (this.ASMClient != null) && (ASMClient.IsAvailable))
				{
                    if (!ASMClient.IsPanelServiceAvailable(cPanelServiceComputer))
                    {
                        //Initialize is a performance intensive function, only initialize if we
                        //cant tell that the service is accesssible.
                        bool bIsRemote;
                        // InitializePanel is called only when the panel service cannot be reached.
                        // The remote flag it returns is not used.
                        InitializePanel(nPanel,false,out bIsRemote);
                    }

                    // The online check comes after the optional initialize, so it sees the panel
                    // state after any re-initialization.
                    MonitorPointMode MonitorMode = (MonitorPointMode)ASMClient.IsPanelOnline(nPanel, cPanelServiceComputer);
                    if (MonitorMode != MonitorPointMode.Offline)
                    {                    
                        ASMClient.TransactionPollingControl(nPanel, cPanelServiceComputer, bEnableTransactions);
                    }
                }

            }
			catch (Exception loException)
			{
				loException.WriteToTrace();
				if(AppContext.One.ExHandler.Handle(loException))
					throw;
			}
		}

	    /// <summary>
	    /// This passes straight through to ASMClient with no try/catch, so a null ASMClient or a
	    /// client error reaches the caller.
	    /// </summary>
	    public bool ToggleDebugLogging(bool enabled, string computerPanelServiceRunning)
	    {
	        bool returnVal = false;
            
		    returnVal = ASMClient.ToggleDebugLogging(enabled, computerPanelServiceRunning);

	        return returnVal;
	    }

		#endregion public client functions
		
		#region ControlPoint Commands

		/// <summary>
		/// This method is used to turn a ControlPoint on based on the ControlPoint's database ID.
		/// It sends a command to the panel and waits for a response.
		/// </summary>
		/// <param name="ControlPointID">The ControlPoint's database ID.</param>
		/// <returns>True if the panel status was good. False otherwise.</returns>
		public bool ControlPointOn(int ControlPointID)
		{
			// All control point commands wait up to 30000 for the panel reply. The synchronous
			// forms return false on a failed reply or on any exception, and exceptions are never
			// rethrown.
			bool bResult = false;

			try
			{
				MercuryCmd merCmd = null;
				merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.On, 0, 0, 0);
				bResult = SendControlCommand(merCmd,30000);
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}
			return bResult;
		}

        /// <summary>
        /// This method is used to turn a ControlPoint on based on the ControlPoint's database ID.
        /// It sends a command to the panel and waits for a response.
        /// </summary>
        /// <param name="ControlPointID">The ControlPoint's database ID.</param>
        /// <returns>True if the panel status was good. False otherwise.</returns>
        public bool ControlPointOn(int ControlPointID, AsyncCallback ResultHandler)
        {
            // The async forms return the value from SendControlCommandAsync. The panel's actual
            // result is given to ResultHandler.
            bool bResult = false;
            try
            {
                MercuryCmd merCmd = null;
                merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.On, 0, 0, 0);
                bResult = SendControlCommandAsync(merCmd, 30000, ResultHandler);
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		/// <summary>
		/// This method is used to turn a ControlPoint off based on the ControlPoint's database ID.
		/// It sends a command to the panel and waits for a response.
		/// </summary>
		/// <param name="ControlPointID">The ControlPoint's database ID.</param>
		/// <returns>True if the panel status was good. False otherwise.</returns>
		public bool ControlPointOff(int ControlPointID)
		{
			bool bResult = false;

			try
			{
				MercuryCmd merCmd = null;
				merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.Off, 0, 0, 0);
				bResult = SendControlCommand(merCmd, 30000);
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}
			return bResult;
		}

        /// <summary>
        /// This method is used to turn a ControlPoint off based on the ControlPoint's database ID.
        /// It sends a command to the panel and waits for a response.
        /// </summary>
        /// <param name="ControlPointID">The ControlPoint's database ID.</param>
        /// <returns>True if the panel status was good. False otherwise.</returns>
        public bool ControlPointOff(int ControlPointID, AsyncCallback ResultHandler)
        {
            bool bResult = false;
            try
            {
                MercuryCmd merCmd = null;
                merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.Off, 0, 0, 0);
                bResult = SendControlCommandAsync(merCmd, 30000, ResultHandler);
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		public bool ControlPointPulse(int ControlPointID, int PulseTime)
		{
			bool bResult = false;

			try
			{
				MercuryCmd merCmd = null;
				// Only PulseTime is used for a single pulse. The off time and repeat count are
				// passed as 0.
				merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.SinglePulse, PulseTime, 0, 0);
				bResult = SendControlCommand(merCmd, 30000);
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}
			return bResult;
		}

        /// <summary>
        /// Async version of existing ControlPointPulse. Refer to previous for documentation.
        /// </summary>
        /// <param name="ControlPointID"></param>
        /// <param name="PulseTime"></param>
        /// <returns></returns>
        public bool ControlPointPulse(int ControlPointID, int PulseTime, AsyncCallback ResultHandler)
        {
            bool bResult = false;
            try
            {
                MercuryCmd merCmd = null;
                merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.SinglePulse, PulseTime, 0, 0);
                bResult = SendControlCommandAsync(merCmd, 30000, ResultHandler);
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		public bool ControlPointRepeatPulse(int ControlPointID, int OnTime, int OffTime, int RepeatCount)
		{
			bool bResult = false;

			try
			{
				MercuryCmd merCmd = null;
				// OnTime, OffTime and RepeatCount go to the builder unchanged. Any range checks
				// happen there or on the panel.
				merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.RepeatingPulse, OnTime, OffTime, RepeatCount);
				bResult = SendControlCommand(merCmd, 30000);
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}
			return bResult;
		}

        /// <summary>
        /// Async version of ControlPointRepeatPulse. Refer to previous for documentation.
        /// </summary>
        /// <param name="ControlPointID"></param>
        /// <param name="OnTime"></param>
        /// <param name="OffTime"></param>
        /// <param name="RepeatCount"></param>
        /// <returns></returns>
        public bool ControlPointRepeatPulse(int ControlPointID, int OnTime, int OffTime, int RepeatCount, AsyncCallback ResultHandler)
        {
            bool bResult = false;
            try
            {
                MercuryCmd merCmd = null;
                merCmd = BuildControlPointControl(ControlPointID, ControlPointCommands.RepeatingPulse, OnTime, OffTime, RepeatCount);
                bResult = SendControlCommandAsync(merCmd, 30000, ResultHandler);
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		#endregion ControlPoint Commands

		
		#region MonitorPoint Commands

        /// <summary>
        /// Global masking control. The MerMessageHost sends MaskSetClear for each monitorpoint in N_MonitorPoint.
        /// The mask value is associated with the monitorpoint is applied by the panel upon receiving the Set/Clear command.
        /// 
        /// This method will send a mask control command to each monitor point in the input dictionary.
        /// </summary>
        /// <param name="ResultHandler"></param>
        /// <param name="mapControllerToMonitorPoints">A dictionary mapping controller ids to monitor point ids.</param>
        /// <param name="mask">True to mask, false to clear.</param>
        /// <returns></returns>
        public bool MaskMonitorGlobalSetCommand(Dictionary<short, List<short>> mapControllerToMonitorPoints, bool mask, AsyncCallback resultHandler)
        {
            // The result is true once every command is queued, before any panel replies. Per-point
            // results arrive through resultHandler. An empty dictionary still sends an empty batch
            // and returns true.
            bool bResult = false;
            string panelServiceComputer = String.Empty;
            try
            {
                MercuryCmdManager manager = new MercuryCmdManager();

                foreach (KeyValuePair<short, List<short>> items in mapControllerToMonitorPoints)
                {
                    short ControllerId = items.Key;
                    // The return value of the lookup is ignored, so each command is addressed to
                    // whatever computer name the lookup gives for this controller.
                    GetPanelServiceComputer(ControllerId, out panelServiceComputer);

                    foreach (short monitorPointId in items.Value)
                    {
                        // This struct only holds the controller and point numbers that are copied
                        // into the mask command. It is never sent itself.
                        MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();

                        stCmd.SCP_Number = ControllerId;
                        stCmd.MonitorPointNumber = monitorPointId;

                        MERC_CMD_MP_MASK_CONTROL stMaskCmd = new MERC_CMD_MP_MASK_CONTROL();
                        stMaskCmd.SCP_Number = stCmd.SCP_Number;
                        stMaskCmd.MonitorPointNumber = stCmd.MonitorPointNumber;

                        // One mask value applies to every point in the batch, so mixed set and
                        // clear needs separate calls.
                        stMaskCmd.MaskSetClear = SqlParamHelper.GetShort(mask);

                        MercuryCmd merCmd = new MercuryCmd((int)stCmd.SCP_Number, MercuryCfgCmnd.MonitorPointMaskControl306, stMaskCmd, panelServiceComputer);
                        manager.Add(merCmd);
                    }

                }

                // All points across all controllers go out as one batch with a 30000 timeout.
                manager.SendCommandsGetResultsAsync(30000, resultHandler);
                bResult = true;
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(loException))
                    throw;
            }
            return bResult;
        }

		/// <summary>
		/// This method sets the mode for the passed monitor point.
		/// NOTE:  This method will not have any effect on a monitor point with a roll up.
		/// </summary>
		/// <param name="MonitorPointID">The MonitorPoints database ID.</param>
		/// <param name="Mode">The value of the mode to set. See the MonitorPointMode for possible values and their meanings.
		/// In full roll up mode the only valid modes are Secure, Access and Special Secure.</param>
		/// <returns>True if the panel status was good. False otherwise.</returns>
		public bool SetMonitorPointMode(int MonitorPointID, int Mode)
		{
			// Mode is changed by reading the point's current configuration from the database and
			// resending it whole. Logging mode and both delays keep their database values.
			bool bResult = false;

			try
			{
				MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
				MercuryCmd merCmd = null;
				merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
				if (merCmd != null)
				{
					stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
					// SetMonitorPointValues reads the configuration from the database again, so
					// the values read here come from one read and are sent with another. A change
					// in between is not detected.
					bResult = SetMonitorPointValues(MonitorPointID, Mode, stCmd.LogFunctionCode, stCmd.EntryDelay, stCmd.ExitDelay);
				}
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}

			return bResult;
		}

        /// <summary>
        /// Async version of SetMonitorPointMode, refer to previous one for documentation.
        /// </summary>
        /// <param name="MonitorPointID"></param>
        /// <param name="Mode"></param>
        /// <returns></returns>
        public bool SetMonitorPointModeAsync(int MonitorPointID, int Mode, AsyncCallback resultHandler)
        {
            bool bResult = false;
            try
            {
                MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
                MercuryCmd merCmd = null;
                merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
                if (merCmd != null)
                {
                    stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
                    bResult = SetMonitorPointValuesAsync(MonitorPointID, Mode, stCmd.LogFunctionCode, stCmd.EntryDelay, stCmd.ExitDelay, resultHandler);
                }
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		/// <summary>
		/// This method sets the logging mode for the passed monitor point.
		/// </summary>
		/// <param name="MonitorPointID">The MonitorPoints database ID.</param>
		/// <param name="LoggingMode">The value of the Logging Mode to set. See the MonitorPointMode for possible values and their meanings.
		/// In full roll up mode the only valid modes are Secure, Access and Special Secure.</param>
		/// <returns>True if the panel status was good. False otherwise.</returns>
		public bool SetMonitorPointLogging(int MonitorPointID, int LoggingMode)
		{
			// Logging mode is changed the same way as Mode. The other three fields are copied from
			// the database configuration.
			bool bResult = false;

			try
			{
				MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
				MercuryCmd merCmd = null;
				merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
				if (merCmd != null)
				{
					stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
					bResult = SetMonitorPointValues(MonitorPointID, stCmd.MonitorPointMode, LoggingMode, stCmd.EntryDelay, stCmd.ExitDelay);
				}
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}

			return bResult;
		}

        /// <summary>
        /// Async version of SetMonitorPointLogging, refer to previous one for documentation.
        /// </summary>
        /// <param name="MonitorPointID"></param>
        /// <param name="LoggingMode"></param>
        /// <returns></returns>
        public bool SetMonitorPointLoggingAsync(int MonitorPointID, int LoggingMode, AsyncCallback resultHandler)
        {
            bool bResult = false;
            try
            {
                MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
                MercuryCmd merCmd = null;
                merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
                if (merCmd != null)
                {
                    stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
                    bResult = SetMonitorPointValuesAsync(MonitorPointID, stCmd.MonitorPointMode, LoggingMode, stCmd.EntryDelay, stCmd.ExitDelay, resultHandler);
                }
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		/// <summary>
		/// This method sets the entry delay for the passed monitor point.
		/// </summary>
		/// <param name="MonitorPointID">The MonitorPoints database ID.</param>
		/// <param name="EntryDelay">The value of the Entry Delay to set in seconds.</param>
		/// <returns>True if the panel status was good. False otherwise.</returns>
		public bool SetMonitorPointEntryDelay(int MonitorPointID, int EntryDelay)
		{
			// The entry delay is sent in seconds. The other fields keep their database values.
			bool bResult = false;

			try
			{
				MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
				MercuryCmd merCmd = null;
				merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
				if (merCmd != null)
				{
					stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
					bResult = SetMonitorPointValues(MonitorPointID, stCmd.MonitorPointMode, stCmd.LogFunctionCode, EntryDelay, stCmd.ExitDelay);
				}
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}

			return bResult;
		}

        /// <summary>
        /// Async version of SetMonitorPointEntryDelay, refer to previous one for documentation.
        /// </summary>
        /// <param name="MonitorPointID"></param>
        /// <param name="EntryDelay"></param>
        /// <returns></returns>
        public bool SetMonitorPointEntryDelayAsync(int MonitorPointID, int EntryDelay, AsyncCallback resultHandler)
        {
            bool bResult = false;
            try
            {
                MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
                MercuryCmd merCmd = null;
                merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
                if (merCmd != null)
                {
                    stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
                    bResult = SetMonitorPointValuesAsync(MonitorPointID, stCmd.MonitorPointMode, stCmd.LogFunctionCode, EntryDelay, stCmd.ExitDelay, resultHandler);
                }
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		/// <summary>
		/// This method sets the exit delay for the passed monitor point.
		/// </summary>
		/// <param name="MonitorPointID">The MonitorPoints database ID.</param>
		/// <param name="ExitDelay">The value of the Exit Delay to set in seconds.</param>
		/// <returns>True if the panel status was good. False otherwise.</returns>
		public bool SetMonitorPointExitDelay(int MonitorPointID, int ExitDelay)
		{
			// The exit delay is sent in seconds. The other fields keep their database values.
			bool bResult = false;

			try
			{
				MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
				MercuryCmd merCmd = null;
				merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
				if (merCmd != null)
				{
					stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
					bResult = SetMonitorPointValues(MonitorPointID, stCmd.MonitorPointMode, stCmd.LogFunctionCode, stCmd.EntryDelay, ExitDelay);
				}
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				AppContext.One.ExHandler.Handle(loException);
			}

			return bResult;
		}

        /// <summary>
        /// Async version of SetMonitorPointExitDelay, refer to previous one for documentation.
        /// </summary>
        /// <param name="MonitorPointID"></param>
        /// <param name="ExitDelay"></param>
        /// <returns></returns>
        public bool SetMonitorPointExitDelayAsync(int MonitorPointID, int ExitDelay, AsyncCallback resultHandler)
        {
            bool bResult = false;
            try
            {
                MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
                MercuryCmd merCmd = null;
                merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
                if (merCmd != null)
                {
                    stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
                    bResult = SetMonitorPointValuesAsync(MonitorPointID, stCmd.MonitorPointMode, stCmd.LogFunctionCode, stCmd.EntryDelay, ExitDelay, resultHandler);
                }
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                AppContext.One.ExHandler.Handle(loException);
            }
            return bResult;
        }

		/// <summary>
		/// This method changes all the values of a monitor point.
		/// NOTE:  This method will not have any effect on a monitor point with a roll up.
		/// </summary>
		/// <param name="MonitorPointID">The MonitorPoints database ID.</param>
		/// <param name="Mode">The value of the mode to set. See the MonitorPointMode for possible values and their meanings.
		/// In full roll up mode the only valid modes are Secure, Access and Special Secure.</param>
		/// <param name="LoggingMode">The value of the Logging Mode to set. See the MonitorPointMode for possible values and their meanings.
		/// In full roll up mode the only valid modes are Secure, Access and Special Secure.</param>
		/// <param name="EntryDelay">The value of the Entry Delay to set in seconds.</param>
		/// <param name="ExitDelay">The value of the Exit Delay to set in seconds.</param>
		/// <returns>True if the panel status was good. False otherwise.</returns>
		public bool SetMonitorPointValues(int MonitorPointID, int Mode, int LoggingMode, int EntryDelay, int ExitDelay)
		{
			// Returns false without sending when the point has no configuration in the database
			// (null command). Exceptions are rethrown only when the handler asks for it.
			bool bResult = false;

			try
			{
				MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
				MercuryCmd merCmd = null;
				merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
				if (merCmd != null)
				{
					stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
					// Each int is narrowed to short without a range check, so values above 32767
					// wrap. For example, an EntryDelay of 40000 is sent as -25536.
					stCmd.MonitorPointMode = (short)Mode;
					stCmd.LogFunctionCode = (short)LoggingMode;
					stCmd.EntryDelay = (short)EntryDelay;
					stCmd.ExitDelay = (short)ExitDelay;
					// The struct is a copy, so it must be written back to merCmd.Command or the
					// changes are lost.
					merCmd.Command = stCmd;

					bResult = SendControlCommand(merCmd, 30000);
				}
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(loException))
					throw;
			}

			return bResult;
		}

        /// <summary>
        /// Async version of SetMonitorPointValues, refer to previous one for documentation.
        /// </summary>
        /// <param name="MonitorPointID"></param>
        /// <param name="Mode"></param>
        /// <param name="LoggingMode"></param>
        /// <param name="EntryDelay"></param>
        /// <param name="ExitDelay"></param>
        /// <returns></returns>
        public bool SetMonitorPointValuesAsync(int MonitorPointID, int Mode, int LoggingMode, int EntryDelay, int ExitDelay, AsyncCallback resultHandler)
        {
            bool bResult = false;
            try
            {
                MERC_CMD_MONITORPOINT stCmd = new MERC_CMD_MONITORPOINT();
                MercuryCmd merCmd = null;
                merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
                if (merCmd != null)
                {
                    stCmd = (MERC_CMD_MONITORPOINT)merCmd.Command;
                    stCmd.MonitorPointMode = (short)Mode;
                    stCmd.LogFunctionCode = (short)LoggingMode;
                    stCmd.EntryDelay = (short)EntryDelay;
                    stCmd.ExitDelay = (short)ExitDelay;
                    // The struct must be written back before sending, as in the synchronous form.
                    merCmd.Command = stCmd;
                    bResult = SendControlCommandAsync(merCmd, 30000, resultHandler);
                }
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(loException))
                    throw;
            }

            return bResult;
        }

		#endregion MonitorPoint Commands
		
		#region MonitorPoint Operations

		/// <summary>
		/// This method sets the mask for the requested MonitorPoint.
		/// </summary>
		/// <param name="monitorPointID">The MonitorPoints database Id</param>
		/// <param name="mask">The flag to set/clear the mask with.</param>
		/// <param name="resultHandler">The method to call when the command completes execution.</param>
		/// <returns></returns>
		public bool MaskMonitorPoint(int monitorPointID, bool mask, AsyncCallback resultHandler)
		{
			// The panel and point numbers come from the point's database configuration, and the
			// command goes to the computer recorded on that configuration. The result is true once
			// the command is queued. The panel's reply arrives through resultHandler.
			bool bResult = false;
			try
			{
				MERC_CMD_MP_MASK_CONTROL stMaskCmd = new MERC_CMD_MP_MASK_CONTROL();
				MercuryCmd merMonitorPointConfigCmd = BuildMonitorPointConfigFromDB(monitorPointID);

				if (merMonitorPointConfigCmd != null)
				{
					stMaskCmd.SCP_Number = ((MERC_CMD_MONITORPOINT)merMonitorPointConfigCmd.Command).SCP_Number;
					stMaskCmd.MonitorPointNumber = ((MERC_CMD_MONITORPOINT)merMonitorPointConfigCmd.Command).MonitorPointNumber;
					stMaskCmd.MaskSetClear = SqlParamHelper.GetShort(mask);

					var merMaskCmd = new MercuryCmd((int) stMaskCmd.SCP_Number, MercuryCfgCmnd.MonitorPointMaskControl306, stMaskCmd, merMonitorPointConfigCmd.Computer);

					var manager = new MercuryCmdManager();
					manager.Add(merMaskCmd);
					manager.SendCommandsGetResultsAsync(30000, resultHandler);
					bResult = true;
				}
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(loException))
					throw;
			}
			return bResult;
		}

        /// <summary>
        /// Async version of MaskMonitorPoint, refer to previous one for documentation
        /// </summary>
        /// <param name="MonitorPointID"></param>
        /// <param name="Mask"></param>
        /// <param name="ResultHandler"></param>
        /// <returns></returns>
        public bool MaskMonitorPointAsync(int MonitorPointID, bool Mask, AsyncCallback resultHandler)
        {
            // This form sends through SendControlCommandAsync rather than a MercuryCmdManager, so
            // its result is whatever that call returns.
            bool bResult = false;
            try
            {
                MERC_CMD_MP_MASK_CONTROL stMaskCmd = new MERC_CMD_MP_MASK_CONTROL();
                MercuryCmd merCmd = null;
                merCmd = BuildMonitorPointConfigFromDB(MonitorPointID);
                if (merCmd != null)
                {
                    stMaskCmd.SCP_Number = ((MERC_CMD_MONITORPOINT)merCmd.Command).SCP_Number;
                    stMaskCmd.MonitorPointNumber = ((MERC_CMD_MONITORPOINT)merCmd.Command).MonitorPointNumber;
                    stMaskCmd.MaskSetClear = SqlParamHelper.GetShort(Mask);

                    MercuryCmd merMaskCmd = new MercuryCmd((int)stMaskCmd.SCP_Number, MercuryCfgCmnd.MonitorPointMaskControl306, stMaskCmd, merCmd.Computer);
                    bResult = SendControlCommandAsync(merMaskCmd, 30000, resultHandler);
                }
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(loException))
                    throw;
            }
            return bResult;
        }

		#endregion MonitorPoint Operations


		#region AccessArea Commands

        /// <summary>
        /// Modify area command dispatcher
        /// </summary>
        /// <param name="scpId"></param>
        /// <param name="areaId"></param>
        /// <param name="areaCommand"></param>
        /// <param name="occupancy"></param>
        /// <param name="resultHandler"></param>
        /// <returns></returns>
        public bool AccessAreaModifyAreaCommand(Int16 scpId, Int16 areaId, Int16 areaCommand, Int32 occupancy, AsyncCallback resultHandler)
        {
            // The stored procedure returns rows for the area on every panel, and only the rows for
            // scpId are kept. The result is false when none match. Otherwise it is true once the
            // batch is queued.
            bool bResult = false;
            string computer = String.Empty;
            try
            {
                using (PremisysDataContext premisysData = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var results = premisysData.ID_Command_322(areaId).Where(r => r.SCP_ID == scpId).ToList();
                    if (results.Any())
                    {
                        MercuryCmdManager manager = new MercuryCmdManager();

                        foreach (var row in results)
                        {

                            // A null Mercury_AccessArea_Index throws at .Value here. That
                            // exception goes to the handler below and nothing is sent.
                            MERC_CMD_AREASET stCmd = new MERC_CMD_AREASET
                            {
                                SCP_Number = scpId,
                                AreaNumber = row.Mercury_AccessArea_Index.Value,
                                Command = areaCommand,
                                OccupancyCount = occupancy
                            };
                            // Each row carries its own service computer, so each command is
                            // addressed to the computer recorded for that row.
                            computer = row.ComputerName;
                            MercuryCmd merCmd = new MercuryCmd((int)stCmd.SCP_Number, MercuryCfgCmnd.ModifyAccessAreaCommand322, stCmd,computer);
                            manager.Add(merCmd);
                        }
                                                
                        manager.SendCommandsGetResultsAsync(30000, resultHandler);

                        bResult = true;
                   }
                }
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(loException))
                    throw;
            }
            return bResult;
        }

		/// <summary>
		/// This method is used to control an AccessArea based on the AccessArea's database ID.
		/// It sends a command to the panel and waits for a response.
		/// </summary>
		/// <param name="accessAreaId">The AccessArea's database ID.</param>
		/// <param name="areaCommand">The command to modify the area with.</param>
		/// <param name="occupancy">The occupancy to modify the area with.</param>
	    /// <param name="resultHandler">The method to handle the result of the modify command.</param>
		/// <returns>True if successful, otherwise false.</returns>
		public bool AccessAreaModifyAreaCommand(short accessAreaId, short areaCommand, int occupancy, AsyncCallback resultHandler)
		{
			// Unlike the scpId overload, this sends one command for every panel the area is on.
			// Each panel gets its own area index and computer from the stored procedure. The
			// result is false when the procedure returns no rows.
			bool bResult = false;
		    string computer = String.Empty;
			try
			{
				using (SqlConnection cnSysDb = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					SqlCommand sqlCmd = new SqlCommand("ID_Command_322", cnSysDb);
					sqlCmd.CommandType = CommandType.StoredProcedure;

					SqlParameter procParam = new SqlParameter("@AccessArea_ID", SqlDbType.SmallInt);
					// The stored procedure expects a SmallInt, so the area ID is passed as a
					// 16-bit value.
					procParam.Value = Convert.ToInt16(accessAreaId);
					sqlCmd.Parameters.Add(procParam);

					cnSysDb.Open();
					using (SqlDataReader sqlReader = sqlCmd.ExecuteReader())
					{
						if (sqlReader.HasRows)
						{
                            MercuryCmdManager manager = new MercuryCmdManager();

							while (sqlReader.Read() == true)
							{
								MERC_CMD_AREASET stCmd = new MERC_CMD_AREASET();

								stCmd.SCP_Number = Convert.ToInt16(sqlReader["SCP_ID"]);
								stCmd.AreaNumber = Convert.ToInt16(sqlReader["Mercury_AccessArea_Index"]);
								stCmd.Command = areaCommand;
								stCmd.OccupancyCount = occupancy;
                                // ComputerName is read per row because the panels for one area may
                                // belong to different service computers.
                                computer = Convert.ToString(sqlReader[@"ComputerName"]);
								MercuryCmd merCmd = new MercuryCmd((int)stCmd.SCP_Number, MercuryCfgCmnd.ModifyAccessAreaCommand322, stCmd,computer);

								manager.Add(merCmd);
							}

						    manager.SendCommandsGetResultsAsync(30000, resultHandler);

							bResult = true;
						}
					}
				}
			}
			catch (Exception loException)
			{
				loException.WriteToTrace();
				if (AppContext.One.ExHandler.Handle(loException))
					throw;
			}
			return bResult;
		}

		#endregion AccessArea Commands
		
		#region ACR Commands

        /// <summary>
        /// Dispatch ACR mode setting
        /// </summary>
        /// <param name="scpId"></param>
        /// <param name="acrMercuryIndex"></param>
        /// <param name="acrMode"></param>
        /// <param name="resultHandler"></param>
        /// <returns></returns>
        public bool AcrModeSetCommand(Int16 scpId, Int16 acrMercuryIndex, Int16 acrMode, AsyncCallback resultHandler)
        {
            // The return value of the lookup is ignored, so the command is addressed to whatever
            // computer name the lookup leaves. The result is true once the command is queued. The
            // panel's reply arrives through resultHandler.
            bool bResult = false;
            String cPanelServiceComputer = String.Empty;
            try
            {
                GetPanelServiceComputer(scpId, out cPanelServiceComputer);

                MERC_CMD_ACR_MODE stCmd = new MERC_CMD_ACR_MODE();

                stCmd.SCP_Number = scpId;
                stCmd.ACRNumber = acrMercuryIndex;
                // acrMode is passed through unchecked, so the panel decides whether the value is
                // valid.
                stCmd.ACRMode = acrMode;

                MercuryCmd merCmd = new MercuryCmd((int)stCmd.SCP_Number, MercuryCfgCmnd.SetAcrModeControl308, stCmd, cPanelServiceComputer);
                MercuryCmdManager manager = new MercuryCmdManager();
                manager.Add(merCmd);

                manager.SendCommandsGetResultsAsync(30000, resultHandler);

                bResult = true;
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(loException))
                    throw;
            }
            return bResult;
        }

        /// <summary>
        /// Dispatch acr forced open mask command.
        /// </summary>
        /// <param name="scpId"></param>
        /// <param name="acrMercuryIndex"></param>
        /// <param name="mask"></param>
        /// <param name="resultHandler"></param>
        /// <returns></returns>
        public bool AcrForcedOpenMaskControlCommand(Int16 scpId, Int16 acrMercuryIndex, Int16 mask, AsyncCallback resultHandler)
        {
            bool bResult = false;
            String cPanelServiceComputer = String.Empty;
            try
            {
                GetPanelServiceComputer(scpId, out cPanelServiceComputer);

                MERC_CMD_FORCEDOPEN_MASK stCmd = new MERC_CMD_FORCEDOPEN_MASK();

                stCmd.SCP_Number = scpId;
                stCmd.ACRNumber = acrMercuryIndex;
                // mask is passed straight through as the set or clear value. No bool conversion is
                // done, unlike the monitor point masks.
                stCmd.MaskSetClear = mask;

                MercuryCmd merCmd = new MercuryCmd((int)stCmd.SCP_Number, MercuryCfgCmnd.ACRForceOpenMaskControl309, stCmd, cPanelServiceComputer);
                MercuryCmdManager manager = new MercuryCmdManager();
                manager.Add(merCmd);

                manager.SendCommandsGetResultsAsync(30000, resultHandler);

                bResult = true;
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(loException))
                    throw;
            }
            return bResult;
        }

        /// <summary>
        /// Dispatch acr held open mask command.
        /// </summary>
        /// <param name="scpId"></param>
        /// <param name="acrMercuryIndex"></param>
        /// <param name="mask"></param>
        /// <param name="resultHandler"></param>
        /// <returns></returns>
        public bool AcrHeldOpenMaskControlCommand(Int16 scpId, Int16 acrMercuryIndex, Int16 mask, AsyncCallback resultHandler)
        {
            bool bResult = false;
            String cPanelServiceComputer = String.Empty;
            try
            {
                GetPanelServiceComputer(scpId, out cPanelServiceComputer);

                MERC_CMD_HELDOPEN_MASK stCmd = new MERC_CMD_HELDOPEN_MASK();

                stCmd.SCP_Number = scpId;
                stCmd.ACRNumber = acrMercuryIndex;
                // The held-open mask is passed the same way as the forced-open mask, in its own
                // field and with its own command code.
                stCmd.HeldOpenSetClear = mask;

                MercuryCmd merCmd = new MercuryCmd((int)stCmd.SCP_Number, MercuryCfgCmnd.ACRHeldOpenMaskControl310, stCmd, cPanelServiceComputer);
                MercuryCmdManager manager = new MercuryCmdManager();
                manager.Add(merCmd);

                manager.SendCommandsGetResultsAsync(30000, resultHandler);

                bResult = true;
            }
            catch (Exception loException)
            {
                loException.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(loException))
                    throw;
            }
            return bResult;
        }

		#endregion ACR Commands			
	}
}
