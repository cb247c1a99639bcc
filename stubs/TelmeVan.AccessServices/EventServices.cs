// Stand-in for the access event services and the panel service (see AccessServices.cs): the
// subscriptions of the clients, and the fan-out of each notified event to the listeners whose
// filter spec matches it.
using System;
using System.Collections.Generic;
using System.Linq;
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
using TelmeVan.Access.Eventing.SQLConnectionUpdates;
using TelmeVan.Access.Eventing.Transactions;
using TelmeVan.SecurityServices;

namespace TelmeVan.AccessServices
{
    /// <summary>The listeners of one event family, each with the filter spec it subscribed with (null when the family has none).</summary>
    internal class Subscribers<TListener, TSpec>
    {
        private readonly Dictionary<string, Tuple<TListener, TSpec>> _byId = new Dictionary<string, Tuple<TListener, TSpec>>();
        private readonly Func<TListener, string> _id;

        public Subscribers(Func<TListener, string> id) { _id = id; }

        public void Add(TListener listener, TSpec spec) { lock (_byId) _byId[_id(listener)] = Tuple.Create(listener, spec); }
        public void Remove(TListener listener) { lock (_byId) _byId.Remove(_id(listener)); }

        /// <summary>Hands the event to each listener the filter takes; a listener that cannot be reached is dropped.</summary>
        public void Send(Func<TSpec, bool> takes, Action<TListener> send)
        {
            List<Tuple<TListener, TSpec>> all;
            lock (_byId) all = _byId.Values.ToList();
            foreach (var subscriber in all.Where(s => takes(s.Item2)))
            {
                try { send(subscriber.Item1); }
                catch (Exception) { Remove(subscriber.Item1); }
            }
        }
    }

    public class AccessEventServices : MarshalByRefObject, IAccessEventNotificationServices
    {
        private readonly Subscribers<IAccessTransactionEventListener, AccessTransactionSubscriptionFilterSpec> _transactions = new Subscribers<IAccessTransactionEventListener, AccessTransactionSubscriptionFilterSpec>(l => l.ID);
        private readonly Subscribers<IAccessHardwareStatusEventListener, AccessHardwareStatusFilterSpec> _hardwareStatus = new Subscribers<IAccessHardwareStatusEventListener, AccessHardwareStatusFilterSpec>(l => l.ID);
        private readonly Subscribers<IAccessPhotoRecallEventListener, AccessPhotoRecallSubscriptionFilterSpec> _photoRecall = new Subscribers<IAccessPhotoRecallEventListener, AccessPhotoRecallSubscriptionFilterSpec>(l => l.ID);
        private readonly Subscribers<IAccessAlarmAckUpdateEventListener, object> _alarmAck = new Subscribers<IAccessAlarmAckUpdateEventListener, object>(l => l.ID);
        private readonly Subscribers<IAccessElevatorFloorUpdateEventListener, object> _elevatorFloor = new Subscribers<IAccessElevatorFloorUpdateEventListener, object>(l => l.ID);
        private readonly Subscribers<IAccessSQLConnectionUpdateEventListener, object> _sqlConnection = new Subscribers<IAccessSQLConnectionUpdateEventListener, object>(l => l.ID);
        private readonly Subscribers<IClientActionEventListener, object> _clientAction = new Subscribers<IClientActionEventListener, object>(l => l.ID);
        private readonly Subscribers<IAccessPluginClientEventListener, object> _pluginClient = new Subscribers<IAccessPluginClientEventListener, object>(l => l.ID);
        private readonly Subscribers<IQueuedCommandUpdateEventListener, object> _queuedCommands = new Subscribers<IQueuedCommandUpdateEventListener, object>(l => l.ID);
        private readonly Subscribers<IPluginDeviceStateUpdateEventListener, object> _deviceStateUpdate = new Subscribers<IPluginDeviceStateUpdateEventListener, object>(l => l.ID);
        private readonly Subscribers<IPluginDeviceStateChangedEventListener, object> _deviceStateChanged = new Subscribers<IPluginDeviceStateChangedEventListener, object>(l => l.ID);
        private readonly Subscribers<IBunchCommandsEventListener, object> _bunchCommands = new Subscribers<IBunchCommandsEventListener, object>(l => l.ID);
        private readonly Dictionary<string, short> _deviceStates = new Dictionary<string, short>();

        public override object InitializeLifetimeService() { return null; }

        public void TestConnection() { }
        public void TestConnection_ClientConnecting(string clientMachineName) { }

        public void SubscribeToTransactionEvents(AccessTransactionSubscriptionFilterSpec spec, IAccessTransactionEventListener listener) { _transactions.Add(listener, spec); }
        public void UnsubscribeToTransactionEvents(IAccessTransactionEventListener listener) { _transactions.Remove(listener); }
        public void NotifyTransactionEvent(AccessTransactionFilterFields fields)
        {
            var compressed = fields.Event.CompressTransactionEvent();
            _transactions.Send(spec => spec != null && spec.Matches(fields), l => l.HandleEvent(compressed));
        }

        public void SubscribeToHardwareStatusEvents(AccessHardwareStatusFilterSpec spec, IAccessHardwareStatusEventListener listener) { _hardwareStatus.Add(listener, spec); }
        public void UnsubscribeToHardwareStatusEvents(IAccessHardwareStatusEventListener listener) { _hardwareStatus.Remove(listener); }
        public void NotifyHardwareStatusEvent(AccessHardwareStatusFilterFields fields)
        {
            var compressed = fields.Event.CompressHardwareStatusEvent();
            _hardwareStatus.Send(spec => spec != null && spec.Matches(fields), l => l.HandleEvent(compressed));
        }

        public void SubscribeToAlarmAckUpdateEvents(IAccessAlarmAckUpdateEventListener listener) { _alarmAck.Add(listener, null); }
        public void UnsubscribeToAlarmAckUpdateEvents(IAccessAlarmAckUpdateEventListener listener) { _alarmAck.Remove(listener); }
        public void NotifyAlarmAckUpdateEvent() { _alarmAck.Send(_ => true, l => l.HandleEvent(new AccessAlarmAckUpdateEvent())); }

        public void SubscribeToElevatorFloorUpdateEvents(IAccessElevatorFloorUpdateEventListener listener) { _elevatorFloor.Add(listener, null); }
        public void UnsubscribeToElevatorFloorUpdateEvents(IAccessElevatorFloorUpdateEventListener listener) { _elevatorFloor.Remove(listener); }
        public void NotifyElevatorFloorUpdateEvent(short pointID, bool freeAccess) { _elevatorFloor.Send(_ => true, l => l.HandleEvent(new AccessElevatorFloorUpdateEvent(pointID, freeAccess))); }

        public void SubscribeToSqlConnectionUpdateEvents(IAccessSQLConnectionUpdateEventListener listener) { _sqlConnection.Add(listener, null); }
        public void UnsubscribeToSqlConnectionUpdateEvents(IAccessSQLConnectionUpdateEventListener listener) { _sqlConnection.Remove(listener); }
        public void NotifySqlConnectionUpdateEvent(bool hasConnection) { _sqlConnection.Send(_ => true, l => l.HandleEvent(new AccessSQLConnectionUpdateEvent(hasConnection))); }

        public void SubscribeToClientActionEvents(IClientActionEventListener listener) { _clientAction.Add(listener, null); }
        public void UnsubscribeToClientActionEvents(IClientActionEventListener listener) { _clientAction.Remove(listener); }
        public void NotifyClientActionEvent(short namespaceId, short mapId) { _clientAction.Send(_ => true, l => l.HandleEvent(new ClientActionEvent(namespaceId, mapId))); }

        public void SubscribeToPluginClientEvents(IAccessPluginClientEventListener listener) { _pluginClient.Add(listener, null); }
        public void UnsubscribeToPluginClientEvents(IAccessPluginClientEventListener listener) { _pluginClient.Remove(listener); }
        public void NotifyPluginClientEvent(AccessPluginClientEvent pluginEvent)
        {
            var compressed = pluginEvent.CompressPluginClientEvent();
            _pluginClient.Send(_ => true, l => l.HandleEvent(compressed));
        }

        /// <summary>Photo recall needs the server's photo look-ups: subscriptions are kept, no event is made.</summary>
        public void SubscribeToPhotoRecallEvents(AccessPhotoRecallSubscriptionFilterSpec spec, IAccessPhotoRecallEventListener listener) { _photoRecall.Add(listener, spec); }
        public void UnsubscribeToPhotoRecallEvents(IAccessPhotoRecallEventListener listener) { _photoRecall.Remove(listener); }
        public void NotifyPhotoRecallEvent(AccessPhotoRecallFilterFields fields) { }

        public void SubscribeToQueuedCommandEvents(IQueuedCommandUpdateEventListener listener) { _queuedCommands.Add(listener, null); }
        public void UnsubscribeToQueuedCommandEvents(IQueuedCommandUpdateEventListener listener) { _queuedCommands.Remove(listener); }
        public void NotifyQueuedCommandEvent(QueuedCommandUpdateCompressedEvent commandEvent) { _queuedCommands.Send(_ => true, l => l.HandleEvent(commandEvent)); }

        public void SubscribeToPluginDeviceStateUpdateEvents(IPluginDeviceStateUpdateEventListener listener) { _deviceStateUpdate.Add(listener, null); }
        public void UnsubscribeToPluginDeviceStateUpdateEvents(IPluginDeviceStateUpdateEventListener listener) { _deviceStateUpdate.Remove(listener); }
        public void NotifyPluginDeviceStateUpdateEvent(PluginDeviceStateUpdateEvent commandEvent)
        {
            var compressed = commandEvent.CompressPluginDeviceStateUpdateEvent();
            _deviceStateUpdate.Send(_ => true, l => l.HandleEvent(compressed));
        }

        public void SubscribeToPluginDeviceStateChangedEvents(IPluginDeviceStateChangedEventListener listener) { _deviceStateChanged.Add(listener, null); }
        public void UnsubscribeToPluginDeviceStateChangedEvents(IPluginDeviceStateChangedEventListener listener) { _deviceStateChanged.Remove(listener); }
        public void RegisterPluginStateMonitoring(short namespaceId, string deviceConfig) { lock (_deviceStates) _deviceStates[namespaceId + "/" + deviceConfig] = 0; }
        public void UnRegisterPluginStateMonitoring(short namespaceId, string deviceConfig) { lock (_deviceStates) _deviceStates.Remove(namespaceId + "/" + deviceConfig); }

        public short GetPluginDeviceState(short namespaceId, string deviceConfig)
        {
            short state;
            lock (_deviceStates) return _deviceStates.TryGetValue(namespaceId + "/" + deviceConfig, out state) ? state : (short)-1;
        }

        public void NotifyPluginDeviceStateChangedEvent(PluginDeviceStateChangedCompressedEvent commandEvent)
        {
            var changed = commandEvent.DecompressPluginDeviceStateChangedEvent();
            lock (_deviceStates) _deviceStates[changed.NamespaceId + "/" + changed.DeviceConfiguration] = changed.State;
            _deviceStateChanged.Send(_ => true, l => l.HandleEvent(commandEvent));
        }

        public void SubscribeToBunchCommandsEvents(IBunchCommandsEventListener listener) { _bunchCommands.Add(listener, null); }
        public void UnsubscribeToBunchCommandsEvents(IBunchCommandsEventListener listener) { _bunchCommands.Remove(listener); }
        public void NotifyBunchCommandsEvent(BunchCommandsCompressedEvent commandEvent) { _bunchCommands.Send(_ => true, l => l.HandleEvent(commandEvent)); }
    }

    /// <summary>The panel service of the computer the controllers hang on: the same commands, and the replies a try pushes.</summary>
    public class PanelServices : MarshalByRefObject, IPanelCommandServices, IIDApplicationServices
    {
        private readonly AccessSystemServices _accessSystem;

        public PanelServices(AccessSystemServices accessSystem) { _accessSystem = accessSystem; }

        public override object InitializeLifetimeService() { return null; }

        public void TestConnection() { }
        public void TestConnection_ClientConnecting(string clientMachineName) { }

        public AttachStatus IsPanelAttached(int panelNumber) { return _accessSystem.IsPanelAttached(panelNumber, null); }
        public OnlineStatus IsPanelOnline(int panelNumber) { return _accessSystem.IsPanelOnline(panelNumber, null); }
        public uint NumberOfQueuedCommands(int panelNumber) { return 0; }
        public void ServiceEnabledTransactions(bool bEnableTransactions) { }
        public APICmdResponse SendCommandToPanel(MercuryCmd Command) { return _accessSystem.ProcessCommand(Command); }
        public ChannelInformation GetChannelInformation(int nChannelId) { return null; }
        public ChannelInformation GetCurrentChannelInformation(int nChannelId) { return null; }
        public PanelInformation GetPanelInformation(int nPanelId) { return null; }
        public void StoreIndividualCommandStructure(MercuryCfgCmnd cmdType, object cmdStructure) { _accessSystem.StoreIndividualCommandStructure(cmdType, cmdStructure, null); }
        public bool ToggleDebugLogging(bool enabled) { return true; }

        /// <summary>A reply as if the panel sent it: a status report goes to the hardware status listeners of its panel.</summary>
        public void PushTestMessageOntoQueue(SCPReply replyMessage)
        {
            if (replyMessage.ReplyData is SCPReplyStatusReportBase)
                _accessSystem.Events.NotifyHardwareStatusEvent(new AccessHardwareStatusFilterFields(replyMessage, 0, 0, (short)replyMessage.PanelNumber, 0));
        }

        public long MakeAuthCode(OEMIOType ioType, int oemCode, long mercuryAuthorizationCode, OEMAuthProductID productId, long nSerialNumber) { return 0; }
    }
}
