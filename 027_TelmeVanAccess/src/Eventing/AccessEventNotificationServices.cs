/*
 * Declares the server-side publish and subscribe hub for access events, extending
 * IIDApplicationServices and IIDServices. Each event category has three methods. Subscribe
 * registers a listener, Unsubscribe takes the listener back, and Notify publishes one event to
 * that category. Every listener interface has a HandleEvent method and a string ID. Transactions,
 * hardware status and photo recall subscriptions also take a filter spec, and their Notify methods
 * take filter fields rather than an event object.
 */
using System.Xml.Schema;
using System.Xml.Serialization;

using TelmeVan;
using TelmeVan.Services;
using TelmeVan.SecurityServices;
using TelmeVan.Access.Common.Entities;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Actions;
using TelmeVan.PersistentObjects;
using TelmeVan.Common;
using TelmeVan.API.Objects;

namespace TelmeVan.Access.Eventing
{
    /// <summary>
    /// Callback signatures whose single argument is a concrete photo recall or transaction
    /// subscription spec.
    /// </summary>
    public delegate void AccessPhotoRecallSubscriptionFilterSpecChangedHandler(TelmeVan.Access.Eventing.PhotoRecall.AccessPhotoRecallSubscriptionFilterSpec spec);
    public delegate void AccessTransactionSubscriptionFilterSpecChangedHandler(TelmeVan.Access.Eventing.Transactions.AccessTransactionSubscriptionFilterSpec spec);

    public interface IAccessEventNotificationServices : IIDApplicationServices, IIDServices
    {
        /// <summary>
        /// Takes the concrete AccessTransactionSubscriptionFilterSpec from the Transactions
        /// namespace, not the IAccessTransactionSubscriptionFilterSpec interface that
        /// IAccessEventClient accepts.
        /// </summary>
        void SubscribeToTransactionEvents(TelmeVan.Access.Eventing.Transactions.AccessTransactionSubscriptionFilterSpec spec, TelmeVan.Access.Eventing.Transactions.IAccessTransactionEventListener listener);
        /// <summary>
        /// Unsubscribe methods take only the listener, so the spec registered with it is not
        /// supplied again.
        /// </summary>
        void UnsubscribeToTransactionEvents(TelmeVan.Access.Eventing.Transactions.IAccessTransactionEventListener listener);
        /// <summary>
        /// Receives the fields of one transaction, while listeners get an
        /// AccessTransactionCompressedEvent through HandleEvent.
        /// </summary>
        void NotifyTransactionEvent(TelmeVan.Access.Eventing.Transactions.AccessTransactionFilterFields fields);
        void SubscribeToHardwareStatusEvents(TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec spec, TelmeVan.Access.Eventing.HardwareStatusing.IAccessHardwareStatusEventListener listener);
        void UnsubscribeToHardwareStatusEvents(TelmeVan.Access.Eventing.HardwareStatusing.IAccessHardwareStatusEventListener listener);
        void NotifyHardwareStatusEvent(TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterFields fields);
        /// <summary>
        /// Alarm acknowledgement, elevator floor, SQL connection, client action and plugin client
        /// subscriptions take no filter spec.
        /// </summary>
        void SubscribeToAlarmAckUpdateEvents(TelmeVan.Access.Eventing.AlarmAckUpdates.IAccessAlarmAckUpdateEventListener listener);
        void UnsubscribeToAlarmAckUpdateEvents(TelmeVan.Access.Eventing.AlarmAckUpdates.IAccessAlarmAckUpdateEventListener listener);
        void NotifyAlarmAckUpdateEvent();
        void SubscribeToElevatorFloorUpdateEvents(TelmeVan.Access.Eventing.ElevatorFloorUpdates.IAccessElevatorFloorUpdateEventListener listener);
        void UnsubscribeToElevatorFloorUpdateEvents(TelmeVan.Access.Eventing.ElevatorFloorUpdates.IAccessElevatorFloorUpdateEventListener listener);
        void NotifyElevatorFloorUpdateEvent(short pointID, bool freeAccess);
        /// <summary>
        /// The SQL connection listener interface is declared in the ElevatorFloorUpdates namespace,
        /// so it is referenced from there.
        /// </summary>
        void SubscribeToSqlConnectionUpdateEvents(TelmeVan.Access.Eventing.ElevatorFloorUpdates.IAccessSQLConnectionUpdateEventListener listener);
        void UnsubscribeToSqlConnectionUpdateEvents(TelmeVan.Access.Eventing.ElevatorFloorUpdates.IAccessSQLConnectionUpdateEventListener listener);
        void NotifySqlConnectionUpdateEvent(bool hasConnection);
        void SubscribeToClientActionEvents(TelmeVan.Access.Eventing.ClientAction.IClientActionEventListener listener);
        void UnsubscribeToClientActionEvents(TelmeVan.Access.Eventing.ClientAction.IClientActionEventListener listener);
        void NotifyClientActionEvent(short namespaceId, short mapId);
        void SubscribeToPluginClientEvents(TelmeVan.Access.Eventing.Plugin.IAccessPluginClientEventListener listener);
        void UnsubscribeToPluginClientEvents(TelmeVan.Access.Eventing.Plugin.IAccessPluginClientEventListener listener);
        void NotifyPluginClientEvent(TelmeVan.Access.Eventing.Plugin.AccessPluginClientEvent pluginEvent);
        void SubscribeToPhotoRecallEvents(TelmeVan.Access.Eventing.PhotoRecall.AccessPhotoRecallSubscriptionFilterSpec spec, TelmeVan.Access.Eventing.PhotoRecall.IAccessPhotoRecallEventListener listener);
        void UnsubscribeToPhotoRecallEvents(TelmeVan.Access.Eventing.PhotoRecall.IAccessPhotoRecallEventListener listener);
        void NotifyPhotoRecallEvent(TelmeVan.Access.Eventing.PhotoRecall.AccessPhotoRecallFilterFields fields);
        void SubscribeToQueuedCommandEvents(TelmeVan.Access.Eventing.QueuedCommands.IQueuedCommandUpdateEventListener listener);
        void UnsubscribeToQueuedCommandEvents(TelmeVan.Access.Eventing.QueuedCommands.IQueuedCommandUpdateEventListener listener);
        /// <summary>
        /// Queued command, plugin device state and bunch command notifications pass a ready-built
        /// event object instead of raw values or filter fields.
        /// </summary>
        void NotifyQueuedCommandEvent(TelmeVan.Access.Eventing.QueuedCommands.QueuedCommandUpdateCompressedEvent commandEvent);
        void SubscribeToPluginDeviceStateUpdateEvents(TelmeVan.Access.Eventing.PluginDeviceStateUpdate.IPluginDeviceStateUpdateEventListener listener);
        void UnsubscribeToPluginDeviceStateUpdateEvents(TelmeVan.Access.Eventing.PluginDeviceStateUpdate.IPluginDeviceStateUpdateEventListener listener);
        /// <summary>
        /// Takes PluginDeviceStateUpdateEvent, while
        /// IPluginDeviceStateUpdateEventListener.HandleEvent receives
        /// PluginDeviceStateUpdateCompressedEvent.
        /// </summary>
        void NotifyPluginDeviceStateUpdateEvent(TelmeVan.Access.Eventing.PluginDeviceStateUpdate.PluginDeviceStateUpdateEvent commandEvent);
        void SubscribeToPluginDeviceStateChangedEvents(TelmeVan.Access.Eventing.PluginDeviceStateChanged.IPluginDeviceStateChangedEventListener listener);
        void UnsubscribeToPluginDeviceStateChangedEvents(TelmeVan.Access.Eventing.PluginDeviceStateChanged.IPluginDeviceStateChangedEventListener listener);
        /// <summary>
        /// Registration, unregistration and state lookup are each keyed by a namespace ID together
        /// with a device configuration string; GetPluginDeviceState returns the state as a short.
        /// </summary>
        void RegisterPluginStateMonitoring(short namespaceId, string deviceConfig);
        void UnRegisterPluginStateMonitoring(short namespaceId, string deviceConfig);
        short GetPluginDeviceState(short namespaceId, string deviceConfig);
        void NotifyPluginDeviceStateChangedEvent(TelmeVan.Access.Eventing.PluginDeviceStateChanged.PluginDeviceStateChangedCompressedEvent commandEvent);
        void SubscribeToBunchCommandsEvents(TelmeVan.Access.Eventing.BunchCommands.IBunchCommandsEventListener listener);
        void UnsubscribeToBunchCommandsEvents(TelmeVan.Access.Eventing.BunchCommands.IBunchCommandsEventListener listener);
        void NotifyBunchCommandsEvent(TelmeVan.Access.Eventing.BunchCommands.BunchCommandsCompressedEvent commandEvent);
    }
}
