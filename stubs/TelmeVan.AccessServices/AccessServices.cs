// Stand-in for the access system manager, panel and access event services, the servers that command
// the controllers and hand their replies and events to the clients (no such server is in the code
// base). It answers the remoting calls the access layer's clients make (AccessSystemManagerClient,
// PanelServiceClient, the AccessEventClientBase clients) over .NET Remoting TCP on 127.0.0.1, keeps
// every command it receives, answers each with the command status that a try sets (accepted by
// default) and hands the events that clients notify to the clients whose filter takes them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.AlarmAckUpdates;
using TelmeVan.Access.Eventing.BunchCommands;
using TelmeVan.Access.Eventing.ClientAction;
using TelmeVan.Access.Eventing.ElevatorFloorUpdates;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Eventing.PhotoRecall;
using TelmeVan.Access.Eventing.Plugin;
using TelmeVan.Access.Eventing.PluginDeviceStateChanged;
using TelmeVan.Access.Eventing.PluginDeviceStateUpdate;
using TelmeVan.Access.Eventing.QueuedCommands;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.SecurityServices;

namespace TelmeVan.AccessServices
{
    /// <summary>The services on one TCP port of 127.0.0.1: "AccessSystemServices.rem", "PanelServices.rem" and "AccessEventServices.rem".</summary>
    public class AccessServicesHost : IDisposable
    {
        private readonly TcpChannel _channel;

        public AccessSystemServices AccessSystem { get; private set; }
        public AccessEventServices Events { get; private set; }
        public int Port { get; private set; }

        public AccessServicesHost(int port)
        {
            var properties = new Hashtable { { "port", port }, { "bindTo", "127.0.0.1" }, { "name", "AccessServices" + Guid.NewGuid().ToString("N") } };
            _channel = new TcpChannel(properties, new BinaryClientFormatterSinkProvider(),
                new BinaryServerFormatterSinkProvider { TypeFilterLevel = TypeFilterLevel.Full });
            ChannelServices.RegisterChannel(_channel, false);
            Port = new Uri(((ChannelDataStore)_channel.ChannelData).ChannelUris[0]).Port;
            Events = new AccessEventServices();
            AccessSystem = new AccessSystemServices(Events);
            RemotingServices.Marshal(AccessSystem, "AccessSystemServices.rem");
            RemotingServices.Marshal(AccessSystem.Panel, "PanelServices.rem");
            RemotingServices.Marshal(Events, "AccessEventServices.rem");
        }

        public void Dispose()
        {
            RemotingServices.Disconnect(AccessSystem);
            RemotingServices.Disconnect(AccessSystem.Panel);
            RemotingServices.Disconnect(Events);
            ChannelServices.UnregisterChannel(_channel);
        }

        /// <summary>Runs the services until Enter is pressed: AccessServices.exe [port [change notification port]].</summary>
        public static void Main(string[] args)
        {
            using (var host = new AccessServicesHost(args.Length > 0 ? int.Parse(args[0]) : 0))
            using (var changes = new ChangeNotificationHost(args.Length > 1 ? int.Parse(args[1]) : 0))
            {
                Console.WriteLine("Access services on 127.0.0.1:{0}, change notification at {1}", host.Port, changes.Url);
                Console.ReadLine();
            }
        }
    }

    /// <summary>A command the access system manager received.</summary>
    [Serializable]
    public class ReceivedCommand
    {
        public int PanelNumber { get; set; }
        public MercuryCfgCmnd CommandType { get; set; }
        public object Command { get; set; }
        public string Computer { get; set; }
    }

    /// <summary>The access system manager: takes the clients' commands for the controllers.</summary>
    public class AccessSystemServices : MarshalByRefObject, IDispatchPanelCommandServices, IIDApplicationServices
    {
        private readonly AccessEventServices _events;

        public AccessEventServices Events { get { return _events; } }
        private readonly List<ReceivedCommand> _commands = new List<ReceivedCommand>();
        private int _sequence;

        public AccessSystemServices(AccessEventServices events)
        {
            _events = events;
            Panel = new PanelServices(this);
            Attached = new Dictionary<int, AttachStatus>();
            Online = new Dictionary<int, OnlineStatus>();
            CardDownloads = new List<Tuple<int, Guid>>();
        }

        /// <summary>The panel service of the controllers' computer.</summary>
        public PanelServices Panel { get; private set; }

        /// <summary>The attach and online states of the panels, as a try sets them.</summary>
        public Dictionary<int, AttachStatus> Attached { get; private set; }
        public Dictionary<int, OnlineStatus> Online { get; private set; }

        /// <summary>The status each command is answered with; accepted under the next sequence number by default.</summary>
        public Func<ReceivedCommand, int, SCPReplyCmndStatus> Reply { get; set; }

        /// <summary>The card downloads asked for: panel and the client's session.</summary>
        public List<Tuple<int, Guid>> CardDownloads { get; private set; }

        public List<ReceivedCommand> Commands
        {
            get { lock (_commands) return _commands.ToList(); }
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        public void TestConnection() { }
        public void TestConnection_ClientConnecting(string clientMachineName) { }

        public AttachStatus IsPanelAttached(int nPanelNumber, string sComputer)
        {
            AttachStatus status;
            return Attached.TryGetValue(nPanelNumber, out status) ? status : AttachStatus.NotAttached;
        }

        public OnlineStatus IsPanelOnline(int nPanelNumber, string sComputer)
        {
            OnlineStatus status;
            return Online.TryGetValue(nPanelNumber, out status) ? status : OnlineStatus.PanelOffline;
        }

        public bool IsPanelServiceAvailable(string sPanelServiceComputer)
        {
            return true;
        }

        /// <summary>Keeps the command and sends its status back to the command's receiver, as a panel's reply would come.</summary>
        public APICmdResponse ProcessCommand(MercuryCmd command)
        {
            var received = new ReceivedCommand { PanelNumber = command.PanelNumber, CommandType = command.CommandType, Command = command.Command, Computer = command.Computer };
            int sequence;
            lock (_commands)
            {
                _commands.Add(received);
                sequence = ++_sequence;
            }
            var status = Reply != null ? Reply(received, sequence) : new SCPReplyCmndStatus(true, sequence, string.Empty, null);
            var receiver = command.StatusCallback;
            if (receiver != null)
                ThreadPool.QueueUserWorkItem(_ => receiver.SetCmdStatus(status));
            return new APICmdResponse(true, new[] { (ulong)sequence });
        }

        /// <summary>Keeps the request and tells the client's session that the download went through.</summary>
        public void DownloadCards(int scpId, Guid clientSessionId)
        {
            lock (CardDownloads) CardDownloads.Add(Tuple.Create(scpId, clientSessionId));
            _events.NotifyBunchCommandsEvent(new BunchCommandsEvent(clientSessionId, CardDownloadFinishedStatus, null).CompressBunchCommandsEvent());
        }

        /// <summary>The download status a finished card download reports (a try sets it).</summary>
        public int CardDownloadFinishedStatus { get; set; }

        /// <summary>The items a download of the panels sends, counted in the system database by the access layer.</summary>
        public int GetDownloadPointsCount(List<short> panels, bool isCardDownload)
        {
            return new TelmeVan.Access.AccessSystemInterface().GetPanelsItemsCount(panels, isCardDownload);
        }

        public void ServerLog(List<KeyValuePair<string, string>> logProperties) { }
        public void ServiceEnabledTransactions(bool bEnableTransactions) { }
        public void RouteScpMessage(SCPReply scpReplyMessage) { }
        public ChannelInformation GetChannelInformation(int nChannelId, string sComputer) { return null; }
        public ChannelInformation GetCurrentChannelInformation(int nChannelId, string sComputer) { return null; }
        public PanelInformation GetPanelInformation(int nPanelId, string sComputer) { return null; }

        public void StoreIndividualCommandStructure(MercuryCfgCmnd cmdType, object cmdStructure, string sPanelServiceComputer)
        {
            lock (_commands) _commands.Add(new ReceivedCommand { CommandType = cmdType, Command = cmdStructure, Computer = sPanelServiceComputer });
        }

        public bool ToggleDebugLogging(bool enabled, string computerPanelServiceRunning)
        {
            return true;
        }

        public void NotifyControllerOnlineStatus(short controllerId, bool primaryOnline, bool redundantOnline)
        {
            Online[controllerId] = primaryOnline && redundantOnline ? OnlineStatus.PanelOnlineBoth
                : primaryOnline ? OnlineStatus.PanelOnlinePrimary
                : redundantOnline ? OnlineStatus.PanelOnlineAlternate : OnlineStatus.PanelOffline;
        }

        /// <summary>Authorisation codes are the maker's and are never made here.</summary>
        public long MakeAuthCode(OEMIOType ioType, int oemCode, long mercuryAuthorizationCode, OEMAuthProductID productId, long nSerialNumber, string sPanelServiceComputer)
        {
            return 0;
        }
    }
}
