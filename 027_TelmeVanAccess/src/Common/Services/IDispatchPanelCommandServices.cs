using System;
using System.Collections.Generic;
using System.Security.Principal;
using System.ServiceModel;

using TelmeVan;
using TelmeVan.Services;
using TelmeVan.SecurityServices;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Configuration;

namespace TelmeVan.Access.Common.Services
{
    /// <summary>
    /// Provides functionality relating to the Panel Service's ability to process messages sent to panels
    /// to be sent to the controllers/panels. This is the same as INxClassMessageSender except that
    /// it allows one to execute these operations passing the information needed by the panel
    /// service to properly handle the client request remotely rather than relying on certain local
    /// information to be available.
    /// 
    /// It can function locally (same process, in-memory), in a different process on the same host, or
    /// remotely across the network.
    /// 
    /// It can also send messages to the panel service hosted locally or remotely.
    /// </summary>
    public interface IDispatchPanelCommandServices
    {
        /// <summary>
        /// Each call names the panel service host explicitly, unlike IPanelCommandServices, which
        /// relies on session context.
        /// </summary>
        AttachStatus IsPanelAttached(int nPanelNumber, string sComputer);

        OnlineStatus IsPanelOnline(int nPanelNumber, string sComputer);

        bool IsPanelServiceAvailable(string sPanelServiceComputer);

        /// <summary>
        /// Takes a single command. Unlike the WCF contract, there is no batch form here.
        /// </summary>
        APICmdResponse ProcessCommand(MercuryCmd command);

        /// <summary>
        /// The session ID links the download to the requesting client.
        /// </summary>
        void DownloadCards(int scpId, Guid clientSessionId);

        int GetDownloadPointsCount(List<short> panels, bool isCardDownload);
        
        void ServerLog(List<KeyValuePair<string, string>> logProperties);

        /// <summary>
        /// Has no host argument, just like the WCF operation.
        /// </summary>
        void ServiceEnabledTransactions(bool bEnableTransactions);
        
        /// <summary>
        /// Passes a reply into the message routing path. Nothing is returned to the caller.
        /// </summary>
        void RouteScpMessage(SCPReply scpReplyMessage);
        /// <summary>
        /// Gets the ChannelInformation for a specified channel.
        /// </summary>
        ///<returns>
        ///Returns the ChannelInformation for a specified channel.
        ///</returns>
        ChannelInformation GetChannelInformation(int nChannelId, string sComputer);

        /// <summary>
        /// Gets the GetCurrentChannelInformation for a specified channel.
        /// </summary>
        ///<returns>
        ///Returns the GetCurrentChannelInformation for a specified channel.
        ///</returns>
        ChannelInformation GetCurrentChannelInformation(int nChannelId, string sComputer);

        /// <summary>
        /// Gets the PanelInformation for a specified panel.
        /// </summary>
        ///<returns>
        ///Returns the PanelInformation for a specified panel.
        ///</returns>
        PanelInformation GetPanelInformation(int nPanelId, string sComputer);
 
        /// <summary>
        /// Stores an individual command message structure to be sent to a SCP panel. This includes
        /// AccessLevelGroupMsg, CalendarDayMsg, ResetSinglePanel, CardHolderMsg, EventScheduleMessage
        /// and AccessLevelGroupMessage.
        ///</summary>
        void StoreIndividualCommandStructure(MercuryCfgCmnd cmdType, Object cmdStructure, string sPanelServiceComputer);

        /// <summary>
        /// Toggles debug logging (on or off) for a given host.
        /// <param name="enabled">Whether or not debug logging should be enabled</param>
        /// <param name="computerPanelServiceRunning">The given host</param>
        /// </summary>
        bool ToggleDebugLogging(bool enabled, string computerPanelServiceRunning);
		/// <summary>
		/// Unlike most members, this one has no host argument. The controller ID alone identifies
		/// the target.
		/// </summary>
		void NotifyControllerOnlineStatus(short controllerId, bool primaryOnline, bool redundantOnline);

        ///<summary>
        ///Make an authorization code.
        ///</summary>
        long MakeAuthCode(OEMIOType ioType, int oemCode, long mercuryAuthorizationCode, OEMAuthProductID productId, long nSerialNumber, string sPanelServiceComputer);
	}
}
