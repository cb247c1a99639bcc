using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Text;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.Services;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Services;
using Convert = System.Convert;
using Thread = System.Threading.Thread;

namespace TelmeVan.Access
{
   [Serializable]
   [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2241:ProvideDeserializationMethodsForSerializableTypes"), Localizable(false)]
   public partial class AccessSystemInterface :
      MarshalByRefObject,
      IAsi
   {
      private ResourceManager _ResourceManagerLanguage;
      private Common.Clients.AccessSystemManagerClient _AsmServer = null;
      private SqlConnection _Connection;
      private IAccessEventClient _AccessEventClient = null;
      private Thread _EcAval = null;

      public event EventClientAvailabilityHandler EventClientAvailability;

      public IAccessEventClient EventClient
      {
         get
         {
            if (_AccessEventClient == null)
            {
               // The client is created once and reused. The unavailability handler is wired a
               // single time here, so it is never attached twice.
               _AccessEventClient = new Eventing.AccessEventSelfPacedClient();
               _AccessEventClient.ServicesBecameUnavailable += _AccessEventClient_ServicesBecameUnavailable;
            }

            // The getter reconnects lazily on every access. When the client is still unavailable
            // after that, it raises the unavailability handler synchronously and still returns the
            // client.
            if (_AccessEventClient.IsConnectRequired)
            {
               _AccessEventClient.Connect(false);
            }

            if (!_AccessEventClient.IsAvailable)
            {
               _AccessEventClient_ServicesBecameUnavailable(this, new EventArgs());
            }

            return _AccessEventClient;
         }
      }

      public bool IsAvaliable
      {
         get
         {
            return ASMClient.IsAvailable;
         }
      }

      private const int MAX_TIMEOUT = 30000;
      private const int MAX_AVAILABILITY_TIMEOUT = 5000;
      private const int MAX_RESET_TIMEOUT = 30000;
      private const int MAX_WAIT = 200;
      private const short NOAUTOMATICTRANSACTIONS = 256;
      private const short DAYLIGHT_SAVINGS_TIME_ENABLE = 100;
      private const short DAYLIGHT_SAVINGS_TIME_DISABLE = 0;
      private const short MercuryLoginNumber = 11;
      private const string LocalhostAddress = "127.0.0.1";
      private const short NetworkAddessingModeUniqueId = 3;


      public Common.Clients.AccessSystemManagerClient ASMClient
      {
         get
         {
            if (_AsmServer == null)
            {
               _AsmServer = new Common.Clients.AccessSystemManagerClient();
            }

            // Each access may attempt a reconnect. Callers still need to check IsAvailable,
            // because Connect is not awaited here.
            if (_AsmServer.IsConnectRequired)
            {
               _AsmServer.Connect(false);
            }

            return _AsmServer;
         }
      }

      public AccessSystemInterface()
         : base()
      {
         try
         {
            // Resources and the connection string are read here, and a failure is traced and
            // rethrown, so no partly built instance is returned.
            _ResourceManagerLanguage = new ResourceManager("TelmeVan.Access.English", Assembly.GetExecutingAssembly());
            _Connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr);
            _AsmServer = null;
            _AccessEventClient = null;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            // Rethrows after tracing, so that construction fails visibly instead of going through
            // the exception handler.
            throw;
         }
      } // AccessSystemInterface Constructor 
      #region Admit

      #region Panel Commanding


      public bool DoesLocationExist(int PanelNumber)
      {
         bool bRetVal = false;  // returns true if panel is on.
         try
         {
            string computer = string.Empty;
            // The result is false when the panel has no service computer or the manager is
            // unavailable. In that case "not on" and "unknown" cannot be told apart.
            if (GetPanelServiceComputer(PanelNumber, out computer))
            {
               if (ASMClient != null && ASMClient.IsAvailable)
               {
                  bRetVal = ASMClient.IsPanelServiceAvailable(computer);
               }
            }
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            // Exceptions are swallowed unless the handler asks for a rethrow. In that case the
            // method reports false.
            if (AppContext.One.ExHandler.Handle(ex)) { throw; }
         }

         return bRetVal;
      }

      public bool IsPanelOnline(int Panel)
      {
         bool bRetVal = false;
         try
         {
            string computer = string.Empty;
            if (GetPanelServiceComputer(Panel, out computer))
            {
               // A panel counts as online through the primary port, the alternate port or both.
               // Every other status, including Unspecified, counts as offline.
               switch (ASMClient.IsPanelOnline(Panel, computer))
               {
                  case OnlineStatus.PanelOnlinePrimary:
                  case OnlineStatus.PanelOnlineAlternate:
                  case OnlineStatus.PanelOnlineBoth:
                     bRetVal = true;
                     break;
                  case OnlineStatus.PanelOffline:
                  case OnlineStatus.Unspecified:
                  default:
                     bRetVal = false;
                     break;
               }
            }
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            if (AppContext.One.ExHandler.Handle(ex)) { throw; }
         }

         return bRetVal;
      }

      /// <summary> Creates channels and panels for a given Panel ID. </summary>
      public void CreateChannelsAndPanel(int nPanelId)
      {
         var cmdManager = new MercuryCmdManager();

         string sPanelServiceComputer;

         // A panel without a service computer is skipped silently, and no commands are built.
         if (!GetPanelServiceComputer(nPanelId, out sPanelServiceComputer))
         {
            return;
         }

         PanelInformation persistedPanelInfo = ASMClient.GetPanelInformation(nPanelId, sPanelServiceComputer);

         // Commands are added straight to the manager and sent once the channel and panel setup
         // is queued, and the service records are updated.
         var allChannels = InitializeCreateChannel(nPanelId, sPanelServiceComputer, cmdManager.Add);

         InitializeCreatePanel(nPanelId, allChannels, sPanelServiceComputer, persistedPanelInfo, cmdManager.Add);

         cmdManager.SendCommandsGetResults(MAX_TIMEOUT);
      }

      /// <summary> InitializePanel </summary>
      /// <param name="nPanelId">PanelID to initialize.</param> 
      /// <param name="bResetIfRequired">If the panel configuration requires a reset, the panel is reset only if this flag is true.</param>
      /// <exception cref="TimeoutException"> The panel did not come online within the specified time.</exception>
      /// <returns>A list of commands created</returns>
      public MercuryCmdManager InitializePanel(int nPanelId, bool bResetIfRequired, out bool bResetIsRequired)
      {
         System.Diagnostics.Trace.WriteLine($"InitializePanel( PanelId {nPanelId}, ResetIfRequired {bResetIfRequired} )");
         AppContext.One.Logger.Log($"InitializePanel( PanelId {nPanelId}, ResetIfRequired {bResetIfRequired} )");

         var cmdManager = new MercuryCmdManager();
         // Stays false if an exception is swallowed by the handler, so callers must not treat
         // false as proof that no reset is needed.
         bResetIsRequired = false;
         try
         {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
               // Only initialize a panel that is set to be polled.
               var isPollingPanel = context.SCPs
                  .Where(scps => scps.SCP_ID == nPanelId)
                  .Select(scps => scps.IsPolling)
                  .First<bool>();
               // Non-polling panels return an empty command manager. The caller cannot tell this
               // apart from a panel that needed no commands.
               if (!isPollingPanel)
               {
                  System.Diagnostics.Trace.WriteLine($"PanelId #{nPanelId} should not be polling, aborting initialization.");
                  AppContext.One.Logger.Log($"PanelId #{nPanelId} should not be polling, aborting initialization.");
                  return cmdManager;
               }
            }

            //calling to add other commands dependent on Configuration 
            string sPanelServiceComputer;
            if (GetPanelServiceComputer(nPanelId, out sPanelServiceComputer))
            {
               var persistedPanelInfo = ASMClient.GetPanelInformation(nPanelId, sPanelServiceComputer);

               var allDeviceIds = InitializeCreateChannel(nPanelId, sPanelServiceComputer, cmdManager.Add);

               InitializeCreatePanel(nPanelId, allDeviceIds, sPanelServiceComputer, persistedPanelInfo, cmdManager.Add);

               //set the daylight savings time configuration.
               this.DaylightSavingsTimeConfig(nPanelId, cmdManager.Add);

               // On the first pass a reset is never carried out. A mismatch makes the service's
               // stored structures win, so the panel can come online with its current layout
               // before any reset decision.
               Command1107AndFamily(nPanelId, false, ref bResetIsRequired, sPanelServiceComputer, persistedPanelInfo, cmdManager.Add);

               //attach panel		
               if (ASMClient.IsPanelAttached(nPanelId, sPanelServiceComputer) == 0)
               {
                  AttachSCP(nPanelId, true, cmdManager.Add);
               }

               // Commands are sent to the panel here.
               cmdManager.SendCommandsGetResults(10000);

               // The wait is read in seconds from the ControllerInitWait setting, defaulting to
               // 30. A value that is not numeric throws here, and the exception goes to the
               // handler below.
               if (!WaitForPanelStateChange(nPanelId, System.Convert.ToInt32(ConfigValue.ReadValue("ControllerInitWait", "30")), true))
               {
                  throw new TimeoutException(string.Format("The panel #{0} did not come online within the specified time.  Please check your configuration and try again.", nPanelId));
               }

               //Command 1107 & family is sent again here to ensure admit gets the latest status of the panel, if required
               Command1107AndFamily(nPanelId, bResetIfRequired, ref bResetIsRequired, sPanelServiceComputer, persistedPanelInfo, cmdManager.Add);
               cmdManager.SendCommandsGetResults(MAX_RESET_TIMEOUT);

            }
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            if (AppContext.One.ExHandler.Handle(ex)) { throw; }
         }

         System.Diagnostics.Trace.WriteLine($"PanelId #{nPanelId} Done sending commands.");
         AppContext.One.Logger.Log($"PanelId #{nPanelId} Done sending commands.");

         return cmdManager;
      }


      private void Command1107AndFamily(int nPanelId, bool bResetIfRequired, ref bool bResetIsRequired, string sPanelServiceComputer,
         PanelInformation persistedPanelInfo, Action<MercuryCmd> addCommandAction)
      {
         AppContext.One.Logger.Log($"PanelId #{nPanelId} Sending 1107 command and family.");

         MERC_CMD_SCP_SCP cmd1107;
         MERC_CMD_CARDDATABASE cmd2101;
         MERC_CMD_ELEV_ACCESS_LEVEL_SPEC cmd1501;

         var cmdList = MercCmdScpScp(nPanelId, sPanelServiceComputer, persistedPanelInfo,
            choosePanelCommandsOverDatabase: false, bResetIsRequired: out bResetIsRequired,
            scpConfigStruct: out cmd1107, cardDbStruct: out cmd2101, elevAccessLevelSpec: out cmd1501);

         // When a reset is allowed, the database structures are stored in the service first, so
         // they can be applied after the panel restarts. The command list built from the database
         // is still queued afterwards.
         if (bResetIsRequired)
         {
            if (bResetIfRequired)
            {
               //persist the config struct to memory to be sent after the reset has occurred
               ASMClient.StoreIndividualCommandStructure(MercuryCfgCmnd.MercuryCmdScpScp, cmd1107, sPanelServiceComputer);
               ASMClient.StoreIndividualCommandStructure(MercuryCfgCmnd.MercuryCmdScpAdbSpec, cmd2101, sPanelServiceComputer);
               ASMClient.StoreIndividualCommandStructure(MercuryCfgCmnd.MercuryCmdElAlvlSpc, cmd1501, sPanelServiceComputer);

               ResetPanel(nPanelId, sPanelServiceComputer);
            }
            else
            {
               // Without a reset, the list is rebuilt preferring the panel's current structures. A
               // mismatched layout is therefore never sent to a running panel. This call
               // overwrites bResetIsRequired again, and it is still true, because the mismatch
               // persists.
               cmdList = MercCmdScpScp(nPanelId, sPanelServiceComputer, persistedPanelInfo,
                  choosePanelCommandsOverDatabase: true, bResetIsRequired: out bResetIsRequired,
                  scpConfigStruct: out cmd1107, cardDbStruct: out cmd2101, elevAccessLevelSpec: out cmd1501);
            }
         }

         foreach (MercuryCmd cmd in cmdList)
         {
            addCommandAction.Invoke(cmd);
         }
      }

      private void ResetPanel(int nPanelId, string sPanelServiceComputer)
      {
         var cmdStruct = new MERC_CMD_RESET()
         {
            SCP_Number = (short)nPanelId
         };

         var manager = new MercuryCmdManager();

         manager.SendSingleCommandGetResults(
            new MercuryCmd(nPanelId, MercuryCfgCmnd.MercuryCmdScpReset, cmdStruct, sPanelServiceComputer, "Panel Reset Command(301)"),
            MAX_RESET_TIMEOUT);

         // wait for panel to go offline.
         if (!WaitForPanelStateChange(nPanelId, 30, false))
         {
            throw new TimeoutException(string.Format("The panel #{0} did not go offline within the specified time.  Please check your configuration and try again.", nPanelId));
         }

         // The return timeout of 60 is double the timeout for going offline, giving the restart
         // time to finish. Either failure throws TimeoutException to the caller.
         if (!WaitForPanelStateChange(nPanelId, 60, true))
         {
            throw new TimeoutException(string.Format("The panel #{0} did not come online within the specified time.  Please check your configuration and try again.", nPanelId));
         }
      }

      /// <summary>
      /// Construct append default commands for sending off to admit
      /// </summary>
      /// <returns>
      /// List of commands. CONFIGURATION COMMANDS FOR A PANEL.
      /// </returns>
      private List<MercuryCmd> MercCmdScpScp(int nPanelId, string sPanelServiceComputer, PanelInformation persistedPanelInfo,
         bool choosePanelCommandsOverDatabase, out bool bResetIsRequired, out MERC_CMD_SCP_SCP scpConfigStruct, out MERC_CMD_CARDDATABASE cardDbStruct,
         out MERC_CMD_ELEV_ACCESS_LEVEL_SPEC elevAccessLevelSpec)
      {
         List<MercuryCmd> cmdList = new List<MercuryCmd>();

         // Only bIDReportReset gets an initial value. The other flags are definitely assigned by
         // the out parameters of the calls below.
         bool bPanelConfigReset, bCardDatabaseReset, bElevAccessLevelSpecReset, bIDReportReset = false;

         InitializePanelConfiguration(nPanelId, sPanelServiceComputer, persistedPanelInfo, choosePanelCommandsOverDatabase, cmdList.Add,
            out scpConfigStruct, out bPanelConfigReset);

         bool bIDCommandExist;

         InitializeCardDatabase(nPanelId, sPanelServiceComputer, persistedPanelInfo, choosePanelCommandsOverDatabase, cmdList.Add, out bIDCommandExist,
            out cardDbStruct, out bCardDatabaseReset);

         // The ID-report check is skipped when the card database already forces a reset, since the
         // reset will rewrite it anyway.
         if (bIDCommandExist && !bCardDatabaseReset)
         {
            PerformIDReportCheck(nPanelId, sPanelServiceComputer, persistedPanelInfo, cardDbStruct, cmdList.Add, out bIDReportReset);
         }

         InitializeElevAccessLevelSpec(nPanelId, sPanelServiceComputer, persistedPanelInfo, choosePanelCommandsOverDatabase, cmdList.Add,
            out elevAccessLevelSpec, out bElevAccessLevelSpecReset);

         // Remaining commands are appended after the 1107, 2101 and 1501 commands. Those three
         // configure the panel layout, so they lead the list.
         AppendRemainingInitializationCommands(nPanelId, sPanelServiceComputer, cmdList.Add);

         // A reset is needed if any one of the four structures differs from what the service
         // holds.
         bResetIsRequired = bPanelConfigReset || bCardDatabaseReset || bElevAccessLevelSpecReset || bIDReportReset;

         if (bResetIsRequired)
         {
            System.Diagnostics.Trace.WriteLine($@"PanelId #{nPanelId} Reset is required. bPanelConfigReset {bPanelConfigReset} | bCardDatabaseReset {bCardDatabaseReset} | bElevAccessLevelSpecReset {bElevAccessLevelSpecReset} | bIDReportReset {bIDReportReset}");
            AppContext.One.Logger.Log($@"PanelId #{nPanelId} Reset is required. bPanelConfigReset {bPanelConfigReset} | bCardDatabaseReset {bCardDatabaseReset} | bElevAccessLevelSpecReset {bElevAccessLevelSpecReset} | bIDReportReset {bIDReportReset}");
         }

         return cmdList;
      }

      private List<short> InitializeCreateChannel(int nPanelId, string sPanelServiceComputer, Action<MercuryCmd> addCommandAction)
      {
         List<short> channelList = new List<short>();
         try
         {
            MercuryCmd cmd;
            bool bChannelConfigReset = false;
            using (SqlConnection SqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
               SqlCommand SqlCmd = SqlConfigCmd("ID_Command_012", nPanelId);
               SqlCmd.Connection = SqlConn;
               SqlConn.Open();
               using (SqlDataReader SqlReader = SqlCmd.ExecuteReader())
               {
                  // No rows means no channel commands and an empty list. InitializeCreatePanel
                  // then has no channels to detach from.
                  if (SqlReader.HasRows)
                  {
                     while (SqlReader.Read())
                     {
                        MERC_CMD_CHANNEL cmdStruct = new MERC_CMD_CHANNEL()
                        {
                           ChannelID = SqlParamHelper.GetShort(SqlReader["Channel_ID"]),
                           ChannelCommType = SqlParamHelper.GetShort(SqlReader["CommType_ID"]),
                           RTSControlMode = SqlParamHelper.GetShort(SqlReader["RTSMode_ID"]),
                           Baud = SqlParamHelper.GetInt(SqlReader["BaudRate_ID"]),
                           PhysicalPort = SqlParamHelper.GetShort(SqlReader["PortNumber"]),
                           SCPReplyTimeout = SqlParamHelper.GetInt(SqlReader["SCPReplyTimeout"]),
                           TCPReplyConnectInterval = SqlParamHelper.GetInt(SqlReader["TCPRetryConnectInterval"]),
                           ModemName = SqlParamHelper.GetString(SqlReader["ModemName"])
                        };

                        cmd = new MercuryCmd(nPanelId, MercuryCfgCmnd.MercuryCmdCreateChannel, cmdStruct, sPanelServiceComputer, "Create Channel Command(12)");
                        bChannelConfigReset = false;

                        //Verify with Panel; Let Admit determine if an update is required
                        ChannelInformation persistedChannelInfo = ASMClient.GetChannelInformation(cmdStruct.ChannelID, sPanelServiceComputer);

                        if (persistedChannelInfo.FoundInService)
                        {
                           // A matching stored channel still counts as a reset when the panel is
                           // offline and the service has no current copy of the channel, so the
                           // channel gets recreated.
                           if (persistedChannelInfo.ChannelStructure.Equals(cmdStruct))
                           {
                              if (ASMClient.IsPanelOnline(Convert.ToInt32(nPanelId), sPanelServiceComputer) == OnlineStatus.PanelOffline)
                              {
                                 ChannelInformation currentChannelInfo = ASMClient.GetCurrentChannelInformation(cmdStruct.ChannelID, sPanelServiceComputer);
                                 if (currentChannelInfo.FoundInService == false)
                                 {
                                    bChannelConfigReset = true;
                                 }
                              }
                           }
                           else
                           {
                              bChannelConfigReset = true;
                           }
                        }
                        else
                        {
                           //create channel 
                           bChannelConfigReset = true;
                        }
                        // bChannelConfigReset is cleared for each row, so only channels that need
                        // recreating are detached, queued and stored.
                        if (bChannelConfigReset)
                        {
                           //get a list of all panels attached to this channel
                           List<int> attached = GetAttachedPanelIDList(cmdStruct.ChannelID);
                           // Detach commands for attached panels are queued before the
                           // create-channel command, because a channel must not be recreated under
                           // attached panels.
                           foreach (int panelID in attached)
                           {
                              DetachPanelIfAttached(cmdStruct.ChannelID, (short)panelID, sPanelServiceComputer);
                           }

                           addCommandAction.Invoke(cmd);    // add the create channel command at the end

                           // The structure is stored in the service when it is queued, not after
                           // it is confirmed sent. A later comparison will then match even if
                           // sending fails.
                           ASMClient.StoreIndividualCommandStructure(MercuryCfgCmnd.MercuryCmdCreateChannel, cmdStruct, sPanelServiceComputer);
                        }

                        // Every channel is recorded, changed or not, so the create-panel step can
                        // detach from all of them.
                        channelList.Add(cmdStruct.ChannelID);
                     }
                  }
               }
            }
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            throw;
         }
         return channelList;
      } //function


      private void InitializeCreatePanel(int nPanelId, IEnumerable<short> listChannels, string sPanelServiceComputer,
         PanelInformation panelInfo, Action<MercuryCmd> addCommandAction)
      {
         try
         {
            bool bPanelConfigReset = false;
            MercuryCmd cmd = null;

            MERC_CMD_NEWSCP cmdStruct = MERC_CMD_NEWSCP_FromDatabase(nPanelId);

            cmd = new MercuryCmd(nPanelId, MercuryCfgCmnd.MercuryCmdCreateScp, cmdStruct, sPanelServiceComputer, "Create SCP Command(13)");

            // A missing service record or a missing create structure is treated as a mismatch, so
            // the panel is recreated.
            if (panelInfo.FoundInService && panelInfo.CreateSCPExists)
            {
               if (panelInfo.CreateSCPStructure.Equals(cmdStruct))
               {
                  // A matching structure on an offline panel is recreated anyway, in the hope that
                  // the fresh create brings it back.
                  if (ASMClient.IsPanelOnline(Convert.ToInt32(nPanelId), sPanelServiceComputer) == OnlineStatus.PanelOffline)
                  {
                     bPanelConfigReset = true;
                  }
               }
               else
               {
                  bPanelConfigReset = true;
               }
            }
            else
            {
               bPanelConfigReset = true;
            }
            if (bPanelConfigReset)
            {
               //if panel is attached 
               //to issue a MercuryCmdCreateScp, you must detach it from the channel
               foreach (short channelID in listChannels)
               {
                  DetachPanelIfAttached(channelID, (short)nPanelId, sPanelServiceComputer);
               }

               addCommandAction.Invoke(cmd);    // add the create scp command at the end

               ASMClient.StoreIndividualCommandStructure(MercuryCfgCmnd.MercuryCmdCreateScp, cmdStruct, sPanelServiceComputer);

            }
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            throw;
         }
      } //function

      private MERC_CMD_NEWSCP MERC_CMD_NEWSCP_FromDatabase(int nPanelId)
      {
         MERC_CMD_NEWSCP cmdStruct = new MERC_CMD_NEWSCP();
         {
            using (SqlConnection SqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
               SqlCommand SqlCmd = SqlConfigCmd("ID_Command_013", nPanelId);
               SqlCmd.Connection = SqlConn;
               SqlConn.Open();
               using (SqlDataAdapter SqlDA = new SqlDataAdapter(SqlCmd))
               {
                  DataTable dt = new DataTable("Create Panel Setup");
                  // An empty result leaves every field at its default value, including ScpNumber
                  // 0. The command is still built and compared.
                  if (SqlDA.Fill(dt) > 0)
                  {
                     DataRow drSCP = dt.Rows[0];
                     cmdStruct.ScpNumber = SqlParamHelper.GetShort(drSCP["SCP_ID"]);
                     cmdStruct.HardwareAddress = SqlParamHelper.GetShort(drSCP["PhysicalAddress"]);
                     // The comm type is offset by 256 to set the no-automatic-transactions flag. A
                     // comm type of 2 is sent as 258. A comm type near the short limit would
                     // overflow Convert.ToInt16 and throw.
                     cmdStruct.CommAccess = Convert.ToInt16(SqlParamHelper.GetShort(drSCP["CommType_ID"]) + NOAUTOMATICTRANSACTIONS);

                     cmdStruct.RetryCount = SqlParamHelper.GetShort(drSCP["RetryCount"]);
                     cmdStruct.PollDelay = SqlParamHelper.GetInt(drSCP["PollDelay"]);
                     cmdStruct.CommunicationsString = SqlParamHelper.GetString(drSCP["CommString"]);
                     cmdStruct.PasswordString = SqlParamHelper.GetString(drSCP["PswdString"]);
                     cmdStruct.OfflineTime = SqlParamHelper.GetInt(drSCP["OfflineTime"]);

                     cmdStruct.AltPortEnable = SqlParamHelper.GetShort(drSCP["AltPortEnable"]);
                     cmdStruct.AltPortCommAccess = SqlParamHelper.GetShort(drSCP["AltPortCommAccess"]);
                     cmdStruct.AltPortRetryCount = SqlParamHelper.GetInt(drSCP["AltPortRetryCount"]);
                     cmdStruct.AltPollDelay = SqlParamHelper.GetInt(drSCP["AltPortPollDelay"]);
                     cmdStruct.AltPortCommunicationsString = SqlParamHelper.GetString(drSCP["AltPortCommString"]);
                  }
               }
            }
            // The struct is always returned. Database failures propagate, because nothing here
            // catches them.
            return cmdStruct;
         }
      }

      /// <param name="choosePanelCommandsOverDatabase">if this bool is true, then we must populate the panelConfigurationStruct with the panelInfo structure
      /// because persisted panel commands do not match the new created panel commands</param>
      /// <param name="addCommandAction">Because of the added complexity of the service architecture, we must defer adding the commands to the list
      /// until after they have been created.  Deferments allow for future handling of if one command should be successful the other shouldn't or similar.
      /// Because this bool and panelConfigurationStruct are derived from the same piece of data we don't have to defer anything here.
      /// </param>
      /// <param name="panelConfigurationStruct">
      /// SCP Configuration Command. <br></br>
      /// SCP_Number is 1 for 2208/2209 devices<br></br>
      /// SER_NUM_LOW SER_NUM_HIGH are 8 byte unique identifier pair.<br></br>
      /// REV_MAJOR REV_MINOR are the software revision numbers.
      /// This command is only meaningful in modem operation with remote modems. <br></br>
      /// The number of ports includes indirect panels remote modem masters connected to the panel. <br></br>
      /// Note remote modem masters 2208 and 2209 have 8 ports and can support 1 modem each. <br></br>
      /// The number of transactions buffered in the panel is only meaningful when operating with 2208A and 2209A panels. <br></br>
      /// In multi double panel configurations the value of this field may be 0. <br></br>
      /// The number of SIOs in the panel, ie 1 and 2. <br></br>
      /// The number of monitor points in the panel, ie 8 and 24. <br></br>
      /// The number of control points in the panel, ie 4, 8, and 16. <br></br>
      /// Number of readers in the panel, including the SCP itself. <br></br>
      /// For 2208 and 2209 panels this number is 1 more than the actual physical readers in the panel. <br></br>
      /// This is so the panel can be programmed with an access level structure used for interlock functions for instance. <br></br>
      /// Number of access levels, including NO_ACCESS (0) and ALL_ACCESS (255) <br></br>
      /// which are not programmable. <br></br>
      /// Number of supported triggers.  This number does NOT include automatic triggers 0-31. <br></br>
      /// Number of procedures supported. <br></br>
      /// Panel's time zone offset from GMT in seconds.<br></br>
      /// Number of programmable timezones. <br></br>
      /// Number of programmable holiday groups. <br></br>
      /// Number of supported monitor point groups. <br></br>
      /// The Transaction Buffer Manager can stop saving transactions in the transaction buffer <br></br>
      /// when the number of transactions available to be sent drops below this number. <br></br>
      /// This field can be a value between 0 and MaxTransactions. <br></br>
      /// If this is left 0 a value of 1 or MaxTransactions/16 whichever is greater will be implemented, <br></br>
      /// which corresponds to legacy products. <br></br>
      /// If greater than MaxTransactions a value of MaxTransactions will be implemented. <br></br>
      /// This value is a recommendation to the transaction buffer manager. <br></br>
      /// Enable daylight savings time automatic clock adjustments.
      /// </param>
      private void InitializePanelConfiguration(int nPanelId, string sPanelServiceComputer, PanelInformation panelInfo,
         bool choosePanelCommandsOverDatabase, Action<MercuryCmd> addCommandAction, out MERC_CMD_SCP_SCP panelConfigurationStruct, out bool bResetIsRequired)
      {
         bResetIsRequired = false;
         try
         {
            panelConfigurationStruct = MERC_CMD_SCP_SCP_FromDatabase(nPanelId);

            // Without a stored configuration in the service, no reset is flagged and the database
            // structure is sent as is.
            if (panelInfo.FoundInService && panelInfo.SCPDeviceConfigurationExists)
            {
               if (panelInfo.SCPDeviceConfigurationStructure.Equals(panelConfigurationStruct) == false)
               {
                  bResetIsRequired = true;
                  System.Diagnostics.Trace.WriteLine(string.Format("MERC_CMD_SCP_SCP FromDatabase = {0}", panelConfigurationStruct.ToString()));
                  System.Diagnostics.Trace.WriteLine(string.Format("MERC_CMD_SCP_SCP PanelCommands= {0}", panelInfo.SCPDeviceConfigurationStructure.ToString()));

                  // On a mismatch, bResetIsRequired is true in both cases. The flag only chooses
                  // whether the panel's structure replaces the database's structure in the
                  // command.
                  if (choosePanelCommandsOverDatabase)
                  {
                     panelConfigurationStruct = panelInfo.SCPDeviceConfigurationStructure;
                  }
               }
            }

            // The 1107 command is always queued, even when nothing differs.
            MercuryCmd panelConfigCmd = new MercuryCmd(nPanelId, MercuryCfgCmnd.MercuryCmdScpScp, panelConfigurationStruct, sPanelServiceComputer, "SCP Configuration Command(1107)");
            addCommandAction.Invoke(panelConfigCmd);
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            throw;
         }
      }

      private MERC_CMD_SCP_SCP MERC_CMD_SCP_SCP_FromDatabase(int nPanelId)
      {
         MERC_CMD_SCP_SCP cmdStruct = new MERC_CMD_SCP_SCP();
         {
            using (SqlConnection SqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
               SqlCommand SqlCmd = SqlConfigCmd("ID_Command_1107", nPanelId);
               SqlCmd.Connection = SqlConn;
               SqlConn.Open();
               using (SqlDataAdapter SqlDA = new SqlDataAdapter(SqlCmd))
               {
                  DataTable dt = new DataTable("Panel Configuration");

                  if (SqlDA.Fill(dt) > 0)
                  {
                     DataRow drSCP = dt.Rows[0];

                     // Setting LastModified to zero makes every stored structure differ in the
                     // same way, so the service compares the remaining fields and the panel
                     // downloads its full configuration.
                     cmdStruct.LastModified = 0;   //force all panel configurations to be downloaded
                     cmdStruct.SCPNumber = SqlParamHelper.GetShort(drSCP["SCP_ID"]);
                     cmdStruct.Serial_Number_Low = SqlParamHelper.GetInt(drSCP["SER_NUM_LOW"]);
                     cmdStruct.Serial_Number_High = SqlParamHelper.GetInt(drSCP["SER_NUM_HIGH"]);
                     cmdStruct.Revision_Major = SqlParamHelper.GetShort(drSCP["REV_MAJOR"]);
                     cmdStruct.Revision_Minor = SqlParamHelper.GetShort(drSCP["REV_MINOR"]);
                     cmdStruct.NumberMSP1Ports = SqlParamHelper.GetShort(drSCP["MSP_PORTS"]);
                     cmdStruct.MaxTransactions = SqlParamHelper.GetInt(drSCP["TRANSACTIONS"]);
                     cmdStruct.NumberOfSios = SqlParamHelper.GetShort(drSCP["NUM_OF_SIOS"]);
                     cmdStruct.NumberOfMonitorPoints = SqlParamHelper.GetShort(drSCP["NUM_OF_MONITORPOINTS"]);
                     cmdStruct.NumberOfControlPoints = SqlParamHelper.GetShort(drSCP["NUM_OF_CONTROLPOINTS"]);
                     // Adds one to the database reader count because the panel counts itself as a
                     // reader; a stored count of 4 is sent as 5.
                     cmdStruct.NumberOfAccessControlReaders = Convert.ToInt16(1 + (int)SqlParamHelper.GetShort(drSCP["NUM_OF_ACRS"]));
                     cmdStruct.NumberOfAccessLevels = SqlParamHelper.GetShort(drSCP["NUM_OF_ACCESSLEVELS"]);
                     cmdStruct.NumberOfTriggers = SqlParamHelper.GetShort(drSCP["NUM_OF_TRIGGERS"]);
                     cmdStruct.NumberOfProcedures = SqlParamHelper.GetShort(drSCP["NUM_OF_PROCEDURES"]);
                     //Get the base utc offset for the given time zone(admits gmt offset is really utc soo...)
                     cmdStruct.GMT_PanelOffset = -Convert.ToInt32(TimeZoneInfo.FindSystemTimeZoneById(drSCP["TimeZoneRegionId"].ToString()).BaseUtcOffset.TotalSeconds);
                     cmdStruct.NumberOfTimezones = SqlParamHelper.GetShort(drSCP["NUM_OF_TIMEZONES"]);
                     cmdStruct.NumberOfHolidays = SqlParamHelper.GetShort(drSCP["NUM_OF_HOLIDAYS"]);
                     cmdStruct.NumberOfMonitorPointGroups = SqlParamHelper.GetShort(drSCP["NUM_OF_MONITORGROUPS"]);
                     cmdStruct.UnreportedTransactionLimit = SqlParamHelper.GetInt(drSCP["TRANSLIMIT"]);
                     // Daylight saving is enabled whenever the zone observes it at all. The flag
                     // is sent as 100 or 0, and nothing else is sent here.
                     cmdStruct.EnableDaylightSavingsTime = TimeZoneInfo.FindSystemTimeZoneById(drSCP["TimeZoneRegionId"].ToString()).SupportsDaylightSavingTime ? DAYLIGHT_SAVINGS_TIME_ENABLE : DAYLIGHT_SAVINGS_TIME_DISABLE;
                  }
               }
            }
            return cmdStruct;
         }
      }

      private void InitializeElevAccessLevelSpec(int panelId, string computer, PanelInformation panelInfo,
         bool choosePanelCommandsOverDatabase, Action<MercuryCmd> addCommandAction, out MERC_CMD_ELEV_ACCESS_LEVEL_SPEC elevAccessLevelSpec, out bool resetIsRequired)
      {
         resetIsRequired = false;
         try
         {
            elevAccessLevelSpec = MERC_CMD_ELEV_ACCESS_LEVEL_SPEC_FromDatabase(panelId);

            // Follows the same compare rule as the 1107 configuration: a mismatch with a stored
            // spec flags a reset, and the command is always queued.
            if (panelInfo.FoundInService && panelInfo.ElevAccessLevelSpecExists)
            {
               if (panelInfo.ElevAccessLevelSpecStructure.Equals(elevAccessLevelSpec) == false)
               {
                  resetIsRequired = true;
                  System.Diagnostics.Trace.WriteLine(string.Format("MERC_CMD_ELEV_ACCESS_LEVEL_SPEC FromDatabase = {0}", elevAccessLevelSpec.ToString()));
                  System.Diagnostics.Trace.WriteLine(string.Format("MERC_CMD_ELEV_ACCESS_LEVEL_SPEC PanelCommands= {0}", panelInfo.ElevAccessLevelSpecStructure.ToString()));

                  if (choosePanelCommandsOverDatabase)
                  {
                     elevAccessLevelSpec = panelInfo.ElevAccessLevelSpecStructure;
                  }
               }
            }

            MercuryCmd cmd = new MercuryCmd(panelId, MercuryCfgCmnd.MercuryCmdElAlvlSpc, elevAccessLevelSpec, computer, "SCP Elevator Access Level Spec Command(501)");
            addCommandAction.Invoke(cmd);
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            throw;
         }
      }
      #endregion

      #endregion
   }
}
