using System;
using System.ComponentModel;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using TelmeVan.Extensions;
using TelmeVan.Services;


namespace TelmeVan.Access.Common.Clients
{
    [Serializable]
    [Localizable(false)]
    public class PanelServiceClient : ApplicationServicesClientBase
    {
        #region "Fields"

        private string _sPanelServiceComputer = string.Empty;
        
        #endregion "Fields"

        #region "Constructors & finalizers"

        /// <summary>
        /// The base constructor resolves the URL before the null check runs, so a null or empty
        /// name may fail inside GetPanelServicesUrl before the ArgumentNullException below.
        /// </summary>
        public PanelServiceClient(string Computer) : base(AppContext.One.Settings.GetPanelServicesUrl(Computer))
        {
            try
            {
                if (Computer == null || Computer.Equals(string.Empty))
                {
                    // The exception is traced, passed to ExHandler and rethrown, so construction
                    // always fails on a null or empty name.
                    throw new ArgumentNullException("Computer", "The specified argument can not be NULL or Empty");
                }

                _sPanelServiceComputer = Computer;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }
        }

        #endregion "Constructors & finalizers"

        #region "Properties"

        public string Computer
        {
            get { return _sPanelServiceComputer; }
            // The setter changes only the stored name; the service URL was fixed by the
            // constructor and stays the same.
            set { _sPanelServiceComputer = value; }
        }

        #endregion "Properties"

        public override string ServicesName
        {
            get { return "PanelServices"; }
        }

        public override Type ServicesType
        {
            get { return typeof(IPanelCommandServices); }
        }

        #region "Public methods"

        /// <summary>
        /// Get Panel status info from Panel Service
        /// </summary>
        /// <param name="PanelNumber">Panel Number</param>
        /// <returns>AttachStatus enum value</returns>
        public AttachStatus IsPanelAttached(int PanelNumber)
        {
            // Unlike the manager client, this version does not check the computer name and also
            // reports failures to ExHandler.
            AttachStatus ret = AttachStatus.Unspecified;
            try
            {
                if (IsAvailable )
                {
                    ret = GetAssertedServices("IsPanelAttached").IsPanelAttached(PanelNumber);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return ret;
        }

        public OnlineStatus IsPanelOnline(int PanelNumber)
        {
            OnlineStatus ret = OnlineStatus.Unspecified;
            try
            {
                if (IsAvailable)
                {
                    ret = GetAssertedServices("IsPanelOnline").IsPanelOnline(PanelNumber);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return ret;
        }

        public uint NumberOfQueuedCommands(int PanelNumber)
        {
            // 0 is returned on failure as well, so it cannot be told apart from an empty queue.
            uint nRetVal = 0;
            try
            {
                if (IsAvailable)
                {
                    nRetVal = GetAssertedServices("NumberOfQueuedCommands").NumberOfQueuedCommands(PanelNumber);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return nRetVal;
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
                // The caller sees the exception only when ExHandler returns true; otherwise the
                // failure is swallowed.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        public void PushTestMessageOntoQueue(SCPReply replyMessage)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("PushTestMessageOntoQueue").PushTestMessageOntoQueue(replyMessage);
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
        }

        /// <summary>
        /// This function processes a Mercury Command.  All commands to be sent to a panel should call this processing function.  
        /// Returns An APICmdResponse containing a response code indicating the status of the command request and an outbound
        /// command ID assigned by the Command Queuing Service of the Host.  If the response code indicates success the command 
        /// was accepted to be queued for transmission to the panel.  The response will be transmitted to the command sender 
        /// provided by the CommandSender Property of the command based on failure or success of the Command execution.  If 
        /// CommandSender is NULL no response will be returned to the caller.
        /// </summary>
        /// <param name="Command">A MercuryCmd containing the command information to be transmitted.</param>
        /// <returns>An APICmdResponse containing a response code indicating the status of the command request and an outbound command ID assigned by the Host. </returns>
        public APICmdResponse SendCommandToPanel(MercuryCmd Command)
        {
            // The caller gets this empty response when the service is unavailable or the call
            // fails; it is never null.
            APICmdResponse retVal = new APICmdResponse();
            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("SendCommandToPanel").SendCommandToPanel(Command);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return retVal;
        }
        public ChannelInformation GetChannelInformation(int nChannelID)
        {
            // This default is never returned, because the else branch and the catch both throw.
            ChannelInformation retVal = new ChannelInformation();
            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("GetChannelInformation").GetChannelInformation(nChannelID);
                }
                else
                {
                    // The message names the panel service, while the manager client names the
                    // Access System Manager.
                    throw new ServicesConnectionException("Panel Service");
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }

            return retVal;
        }


        public ChannelInformation GetCurrentChannelInformation(int nChannelID)
        {
            ChannelInformation retVal = new ChannelInformation();
            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("GetCurrentChannelInformation").GetCurrentChannelInformation(nChannelID);
                }
                else
                {
                    throw new ServicesConnectionException("Panel Service");
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }

            return retVal;
        }

        public PanelInformation GetPanelInformation(int nPanelID)
        {
            PanelInformation retVal = new PanelInformation();
            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("GetPanelInformation").GetPanelInformation(nPanelID);
                }
                else
                {
                    throw new ServicesConnectionException("Panel Service");
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }

            return retVal;
        }

        public void StoreIndividualCommandStructure(MercuryCfgCmnd cmdType, object cmdStructure)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("StoreIndividualCommandStructure").StoreIndividualCommandStructure(cmdType, cmdStructure);
                }
                else
                {
                    throw new ServicesConnectionException("Panel Service");
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                throw;
            }
        }

        #region "Mercury debug logging methods"
        /// <summary>
        /// This function toggles the panel service debug logging
        /// </summary>
        /// <param name="enabled">Boolean indicating the value to set the debug logging to in the registery</param>
        /// <returns>Returns true if the debug logging is switched on succesfully, false otherwise</returns>
        public bool ToggleDebugLogging(bool enabled)
        {
            bool retVal = false;
            try
            {
                if (IsAvailable)
                {

                    retVal = GetAssertedServices("ToggleDebugLogging").ToggleDebugLogging(enabled);

                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return retVal;
        }
        #endregion "Mercury debug logging methods"

        #region "Mercury auth code methods"
        /// <summary>
        /// This function makes an OEM auth code for a downstream object.
        /// </summary>
        /// <param name="ioType">The OEM I/O type</param>
        /// <param name="oemCode">the OEM code</param>
        /// <param name="mercuryAuthorizationCode">the base Mercury auth code</param>
        /// <param name="productId">the OEM auth product id</param>
        /// <param name="nSerialNumber">The serial number of the downstream object</param>
        /// <returns>a long representing the OEM auth code</returns>
        public long MakeAuthCode(OEMIOType ioType, int oemCode, long mercuryAuthorizationCode, OEMAuthProductID productId, long nSerialNumber)
        {
            // As in the manager client, 0 means either failure or a real code of 0.
            long authCode = 0;
            try
            {
                if (IsAvailable)
                {
                    authCode = GetAssertedServices("MakeAuthCode").MakeAuthCode(ioType, oemCode, mercuryAuthorizationCode, productId, nSerialNumber);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }

            return authCode;
        }
        #endregion "Mercury auth code methods"

        #endregion "Public methods"

        #region "Private methods"

        /// <summary>
        /// Protected rather than private so subclasses can reach the typed proxy.
        /// </summary>
        protected IPanelCommandServices GetAssertedServices([Localizable(false)] string actionDescription)
        {
            return (IPanelCommandServices)base.GetAssertedServices(actionDescription);
        }

        #endregion "Private methods"
    }
}
