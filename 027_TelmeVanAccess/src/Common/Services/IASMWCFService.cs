/*
 * Declares the WCF service contract for the panel service. It covers panel and channel status
 * queries, command processing and queue depth, card downloads, enabling transactions, routing SCP
 * messages and server logging. Most operations name the target host with a computer-name string
 * alongside the panel or channel number. Most of them also have the same signature as a method on
 * IDispatchPanelCommandServices. No operation is marked one-way, so even the void operations wait
 * for the service's reply and can surface faults.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Common.Services
{
    [ServiceContract]
    public interface IASMWCFService
    {
        [OperationContract]
        OnlineStatus IsPanelOnline(int nPanelNumber, string sComputer);
        [OperationContract]
        AttachStatus IsPanelAttached(int nPanelNumber, string sComputer);
        [OperationContract]
        bool IsPanelServiceAvailable(string sPanelServiceComputer);
        [OperationContract]
        void RemovePanelService(string sPanelServiceComputer);
        [OperationContract]
        uint NumberOfQueuedCommands(int nPanelNumber, string sComputer);
        [OperationContract]
        ChannelInformation GetChannelInformation(int nChannelId, string sComputer);
        [OperationContract]
        ChannelInformation GetCurrentChannelInformation(int nChannelId, string sComputer);
        [OperationContract]
        PanelInformation GetPanelInformation(int nPanelId, string sComputer);
        [OperationContract]
        void PushTestMessageOntoQueue(SCPReply replyMessage, string panelServiceComputer);
        /// <summary>
        /// cmdStructure is typed as Object, so its runtime type has to be known to the WCF
        /// serializer for the call to go through.
        /// </summary>
        [OperationContract]
        void StoreIndividualCommandStructure(MercuryCfgCmnd cmdType, Object cmdStructure, string sPanelServiceComputer);
        [OperationContract]
        void NotifyControllerOnlineStatus(short controllerId, bool primaryOnline, bool redundantOnline);
        [OperationContract]
        void DownloadCards(int scpId, Guid clientSessionId);
        [OperationContract]
        int GetDownloadPointsCount(List<short> panels, bool isCardDownload);
        [OperationContract]
        APICmdResponse ProcessCommand(MercuryCmd mercCmd);
        [OperationContract]
        List<APICmdResponse> MultiProcessCommand(List<MercuryCmd> command);

        [OperationContract]
        void ServiceEnabledTransactions(bool bEnableTransactions);
        [OperationContract]
        void RouteScpMessage(SCPReply scpReplyMessage);
        
        [OperationContract]
        void ServerLog(List<KeyValuePair<string, string>> logProperties);
    }

}
