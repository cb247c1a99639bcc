using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Diagnostics;
using System.ServiceModel;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.Native.Client;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using TelmeVan.Extensions;
using TelmeVan.Logging;
using TelmeVan.Services;

namespace TelmeVan.Access.Common.Clients
{
    /// <summary>
    /// Access System Management Client.
    /// </summary>
    [Serializable]
    [Localizable(false)]
    public class AccessSystemManagerClient 
        : ApplicationServicesClientBase
        , IServerLogClient
    {
        /// <summary>
        /// Created lazily on the first non-status reply when the WCF route is enabled, and set back
        /// to null after any failure so the next call builds a new channel.
        /// </summary>
        private IASMWCFService _asmwcfClient;
        /// <summary>
        /// Read once in the constructor, so changing the config value needs a new client instance
        /// to take effect.
        /// </summary>
        private readonly bool _enableAsmWcfServiceCall;

        /// <summary>
        /// Unused here; TransactionPollingControl writes -1 as a literal for the same meaning.
        /// </summary>
        private const short DISABLE_REPORTING = -1;
        /// <summary>
        /// Unused here; TransactionPollingControl writes -2 as a literal for the same meaning.
        /// </summary>
        private const short ENABLE_LAST_REPORTED = -2;
        public override string ServicesName
        {
            get { return "AccessSystemServices"; }
        }

        public override Type ServicesType
        {
            get { return typeof(IDispatchPanelCommandServices); }
        }

        private bool EnableAsmWcfServiceCall
        {
            get { return _enableAsmWcfServiceCall; }
        }

        #region "Constructors and finalizers"
        /// <summary>
        /// Uses the configured Access System Management URL; AppContext.One and its Settings must
        /// already be initialised.
        /// </summary>
        public AccessSystemManagerClient() : this(AppContext.One.Settings.AccessSystemManagementServicesUrl) {}

        public AccessSystemManagerClient(ServicesUrl url) : base(url) 
        {
            // Any value that Convert.ToBoolean cannot parse throws here and fails construction; a
            // missing key defaults to "true", which turns the WCF route on.
            _enableAsmWcfServiceCall = Convert.ToBoolean(Premisys.ConfigValue.ReadValue("EnableASMWCFServiceCall", "true"));
        }

        #endregion "Constructors & Finalizers"

        #region "Public methods"
          /// <summary>
        /// Get Panel status info from Panel Service
        /// </summary>
        /// <param name="nPanelNumber">Panel Number</param>
        /// <param name="sComputer">Computer name the panel service is running on</param>
        /// <returns>AttachStatus enum value</returns>
        public AttachStatus IsPanelAttached(int nPanelNumber, string sComputer)
        {
            // Unspecified is returned when the computer name is null or empty, when the service is
            // unavailable, or when the call throws.
            AttachStatus ret = AttachStatus.Unspecified;
            try
            {
                // A null or empty computer name skips the remote call completely, so no panel
                // service is queried.
                if (!string.IsNullOrEmpty(sComputer) && IsAvailable)
                {
                    // Exceptions here are only traced and never passed to ExHandler, so callers
                    // see Unspecified and no error.
                    ret = GetAssertedServices("IsPanelAttached").IsPanelAttached(nPanelNumber, sComputer);
                }
            }
            catch (Exception ex) { ex.WriteToTrace(); }

            return ret;
        }

        public OnlineStatus IsPanelOnline(int nPanelNumber, string sComputer)
        {
            // Unspecified covers an empty computer name, an unavailable service and a failed call
            // alike.
            OnlineStatus ret = OnlineStatus.Unspecified;
            try
            {
                if (!string.IsNullOrEmpty(sComputer) && IsAvailable)
                {
                    ret = GetAssertedServices("IsPanelOnline").IsPanelOnline(nPanelNumber, sComputer);
                }
            }
            catch (Exception ex) { ex.WriteToTrace(); }


            return ret;
        }

        public bool IsPanelServiceAvailable(string sComputer)
        {
            bool ret = false;
            try
            {
                // Same null-or-empty test as IsPanelAttached; in both cases the method returns
                // false without a remote call.
                if (sComputer != null && sComputer != string.Empty && IsAvailable)
                {
                    ret = GetAssertedServices("IsPanelServiceAvailable").IsPanelServiceAvailable(sComputer);
                }
            }
            catch (Exception ex) 
            { 
                ex.WriteToTrace(); 
                // Unlike IsPanelAttached and IsPanelOnline, failures here also go to ExHandler,
                // but false is still returned and nothing is rethrown.
                AppContext.One.ExHandler.Handle(ex);
            }

            return ret;
         }

        public void ServiceEnabledTransactions(bool bEnableTransactions)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("ServiceEnabledTransactions").ServiceEnabledTransactions(bEnableTransactions);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        public void NotifyControllerOnlineStatus(short controllerId, bool primaryOnline, bool redundantOnline)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("NotifyControllerOnlineStatus").NotifyControllerOnlineStatus(controllerId, primaryOnline, redundantOnline);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }
        /// <summary>
        /// This function processes a Mercury Command.  All commands to be sent to a panel should call this processing function.
        /// Returns An APICmdResponse containing a response code indicating the status of the command request and an outbound
        /// command ID assigned by the Command Queuing Service of the Host. If the response code indicates success the command
        /// was accepted to be queued for transmission to the panel. The response will be transmitted to the command sender
        /// provided by the CommandSender Property of the command based on failure or success of the Command execution. If
        /// CommandSender is NULL no response will be returned to the caller.
        /// </summary>
        /// <param name="command">A MercuryCmd containing the command information to be transmitted.</param>
        /// <returns>
        /// An APICmdResponse containing a response code indicating the status of the command request and an outbound
        /// command ID assigned by the Host.
        /// </returns>
        public APICmdResponse ProcessCommand(MercuryCmd command)
        {
            // When the service is unavailable or the call throws, this default response is
            // returned and command.PostResult is left unchanged.
            APICmdResponse APIResponse = new APICmdResponse();
            try
            {
                if (IsAvailable)
                {
                    APIResponse = GetAssertedServices("ProcessCommand").ProcessCommand(command);
                    // PostResult is set only after a successful remote call, so a caller that
                    // reads it after a failure sees its earlier value.
                    command.PostResult = APIResponse;
                }
            }
            catch (Exception ex) { ex.WriteToTrace(); }

            return APIResponse;
        }

        public void DownloadCards(int scpId, Guid clientSessionId)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("DownloadCards").DownloadCards(scpId, clientSessionId);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        public int GetDownloadPointsCount(List<short> panels, bool isCardDownload)
        {
            int retVal = 0;
            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("GetDownloadPointsCount").GetDownloadPointsCount(panels, isCardDownload);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return retVal;
        }

        public void RouteScpMessage(SCPReply scpReplyMessage)
        {
            try
            {
                if (IsAvailable)
                {
                    // With the switch off, every reply goes through the dispatch services as it
                    // did before the dedicated WCF channel existed.
                    if (EnableAsmWcfServiceCall == false)
                    {
                        GetAssertedServices("RouteSCPMessage").RouteScpMessage(scpReplyMessage);
                    }
                    else
                    {
                        // Command status replies always use the dispatch services; only the other
                        // reply types use the separate ASM WCF channel.
                        if (scpReplyMessage.ReplyType == MercurySCPReplyType.MercSCPReplyCmndStatus)
                        {
                            GetAssertedServices("RouteSCPMessage").RouteScpMessage(scpReplyMessage);
                        }
                        else
                        {
                            try
                            {
                                // The factory is local and never closed or kept, so only the
                                // channel survives between calls.
                                if (_asmwcfClient == null)
                                {
                                    ChannelFactory<IASMWCFService> channelFactory =
                                       new ChannelFactory<IASMWCFService>("TelmeVan.Access.Services.ASMWCFService",
                                          new EndpointAddress(AppContext.One.Settings.ASMWCFURI));

                                    _asmwcfClient = channelFactory.CreateChannel();
                                }
                                // A failure here is handled by the inner catch, so the outer catch
                                // only sees errors from the dispatch route or the IsAvailable
                                // check.
                                _asmwcfClient.RouteScpMessage(scpReplyMessage);
                            }
                            catch (Exception ex)
                            {
                                // Shut down the service so the next time through we reinitalize
                                // No need to channelFactory.Close()
                                _asmwcfClient = null;
                                // The channel is cleared before logging, so the next reply
                                // rebuilds it even if the handler throws.
                                ex.WriteToTrace();
                                AppContext.One.ExHandler.Handle(ex);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        public ChannelInformation GetChannelInformation(int nChannelId, string sComputer)
        {
            try
            {
                if (IsAvailable)
                {
                    return GetAssertedServices("GetChannelInformation").GetChannelInformation(nChannelId, sComputer);
                }

                // Unlike the status queries, these lookups have no fallback value, so an
                // unavailable service becomes an exception for the caller.
                throw new ServicesConnectionException("Access System Manager");
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                // The caller gets the exception after it has been traced and passed to ExHandler,
                // so it should not log it again.
                throw;
            }
        }

        public ChannelInformation GetCurrentChannelInformation(int nChannelId, string sComputer)
        {
            try
            {
                if (IsAvailable)
                {
                    return GetAssertedServices("GetCurrentChannelInformation").GetCurrentChannelInformation(nChannelId, sComputer);
                }

                throw new ServicesConnectionException("Access System Manager");
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }
        }

        public PanelInformation GetPanelInformation(int nPanelId, string sComputer)
        {
            try
            {
                if (IsAvailable)
                {
                    return GetAssertedServices("GetPanelInformation").GetPanelInformation(nPanelId, sComputer);
                }

                throw new ServicesConnectionException("Access System Manager");
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }
        }

        /// <summary>
        /// Throws when the service is unavailable; any failure is rethrown after logging.
        /// </summary>
        public void StoreIndividualCommandStructure(MercuryCfgCmnd cmdType, object cmdStructure, string sPanelServiceComputer)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("StoreIndividualCommandStructure").StoreIndividualCommandStructure(cmdType, cmdStructure, sPanelServiceComputer);
                }
                else
                {
                    throw new ServicesConnectionException("Access System Manager");
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }
        }
 

        /// <summary>
        /// This functions controls whether or not Transaction Polling is Enabled or Disabled for the specified Scp.  If 
        /// nPanelNumber is -0- this method enables or disables polling for all panels managed by the containing
        /// Device server. 
        /// </summary>
        /// <param name="nPanelNumber">The Panel Number.   A value of 0 disables or enables polling for all panels.</param>
        /// <param name="sComputer">The computer name the panel to control is attached to</param>
        /// <param name="bEnableTransactions">A boolean value indicating if the polling should be enabled or disabled</param>
        public void TransactionPollingControl(int nPanelNumber, string sComputer, bool bEnableTransactions)
        {
            try
            {

                // Index -2 asks the panel to resume reporting from the last reported transaction
                // and -1 turns reporting off; panel number 0 targets every panel on the device
                // server.
                MERC_CMD_TRANINDEX cmdParam = new MERC_CMD_TRANINDEX()
                {
                    SCPNumber = (short)nPanelNumber,
                    TransactionIndex = bEnableTransactions ? -2 : -1
                };

                MercuryCmd asmCmd = new MercuryCmd(nPanelNumber, MercuryCfgCmnd.MercCfgTransactionData, cmdParam, sComputer);
                // The response is discarded, so a command the host rejects goes unnoticed here.
                ProcessCommand(asmCmd);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// This functions toggles the panel service debug logging on the specified computer 
        /// </summary>
        /// <param name="enabled">Boolean indicating the value to set the debug logging to in the registery</param>
        /// <param name="computerPanelServiceRunning">The computer name that the panel service is running on </param>
        /// <returns>Returns true if the debug logging is switched on succesfully, false otherwise</returns>
        public bool ToggleDebugLogging(bool enabled, string computerPanelServiceRunning)
        {
            bool retVal = false;
            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("ToggleDebugLogging").ToggleDebugLogging(enabled, computerPanelServiceRunning);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return retVal;
        }



        #region "Mercury auth code methods"
        /// <summary>
        /// This function makes an OEM auth code for a downstream object.
        /// </summary>
        /// <param name="ioType">The OEM I/O type</param>
        /// <param name="oemCode">the OEM code</param>
        /// <param name="mercuryAuthorizationCode">the base Mercury auth code</param>
        /// <param name="productId">the OEM auth product id</param>
        /// <param name="nSerialNumber">The serial number of the downstream object</param>
        /// <param name="computerPanelServiceRunning">Computer name the panel service is running on</param>
        /// <returns>a long representing the OEM auth code</returns>
        public long MakeAuthCode(OEMIOType ioType, int oemCode, long mercuryAuthorizationCode, OEMAuthProductID productId, long nSerialNumber, string computerPanelServiceRunning)
        {
            // 0 is returned on any failure, so callers cannot tell a failure from a real code of
            // 0.
            long authCode = 0;
            try
            {
                if (IsAvailable)
                {
                    authCode = GetAssertedServices("MakeAuthCode").MakeAuthCode(ioType, oemCode, mercuryAuthorizationCode, productId, nSerialNumber, computerPanelServiceRunning);
                }
            }
            catch
            {
                Trace.WriteLine("Exception setting MakeAuthCode debug logging");
            }

            return authCode;
        }
        #endregion "Mercury auth code methods"

        #endregion "Public methods"

        #region "Private methods"

        /// <summary>
        /// Hides the base method to give a typed proxy; the cast fails if ServicesType and the
        /// proxy the base class builds ever differ.
        /// </summary>
        private IDispatchPanelCommandServices GetAssertedServices([Localizable(false)] string actionDescription)
        {
            return (IDispatchPanelCommandServices)base.GetAssertedServices(actionDescription);
        }

        #endregion "Private methods"

        #region IServerLogClient implementation
        public void ServerLog(List<KeyValuePair<string, string>> logProperties)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("ServerLog").ServerLog(logProperties);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        bool IServerLogClient.IsConnectRequired
        {
            // Explicit implementation so these members are reached through IServerLogClient and
            // are not public on this class.
            get { return IsConnectRequired; }
        }

        bool IServerLogClient.Connect(bool throwOnErr)
        {
            return base.Connect(throwOnErr);
        }
        #endregion
    }
}
