using System;
using System.Security.Principal;
using System.ServiceModel;

using TelmeVan;
using TelmeVan.Services;
using TelmeVan.SecurityServices;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Common.Services
{
    /// <summary>
    /// Provides functionality relating to the Panel Service's ability to process messages sent to SCP 
    /// panels to be sent to the SCP devices. The asociation between the client and the panel service
    /// is implied by the session-style operation.
    /// 
    /// This service allows a client to have asynchronous communications with the SCP hardware. Clients
    /// can assume the status of the communications channel from the OnLine and Attached properties. The
    /// client can query for how many pending commands for sending to the SCP hardware that exist in the
    /// Panel Service's outbound queue.
    /// 
    /// A reference to this service can be obtained using the ServiceProvider object.
    /// </summary>
    public interface IPanelCommandServices
    {
        /// <summary>
        /// Has no host argument because the session fixes which panel service is used.
        /// </summary>
        AttachStatus IsPanelAttached(int panelNumber);

        OnlineStatus IsPanelOnline(int panelNumber);

        /// <summary>
        /// The count is unsigned, so zero is the lowest value.
        /// </summary>
        uint NumberOfQueuedCommands(int panelNumber);

        void ServiceEnabledTransactions(bool bEnableTransactions);

        /// <summary>
        /// Same role as ProcessCommand in the dispatch interface, but scoped to the session's
        /// service.
        /// </summary>
        APICmdResponse SendCommandToPanel(MercuryCmd Command);

        ChannelInformation GetChannelInformation(int nChannelId);
        ChannelInformation GetCurrentChannelInformation(int nChannelId);
        PanelInformation GetPanelInformation(int nPanelId);
        /// <summary>
        /// cmdStructure is untyped, so its concrete type must match what cmdType expects.
        /// </summary>
        void StoreIndividualCommandStructure(MercuryCfgCmnd cmdType, Object cmdStructure);
        bool ToggleDebugLogging(bool enabled);
        void PushTestMessageOntoQueue(SCPReply replyMessage);
        /// <summary>
        /// Same as the dispatch version, without the host name.
        /// </summary>
        long MakeAuthCode(OEMIOType ioType, int oemCode, long mercuryAuthorizationCode, OEMAuthProductID productId, long nSerialNumber);
    }
}
