/*
 * Client-side view of the access eventing service: it connects, disconnects and tests
 * connectivity, and exposes ServicesBecameAvailable and ServicesBecameUnavailable events. For each
 * event category a caller subscribes, receives updates through a .NET event or a consumer object,
 * and then unsubscribes. Several categories also have a Notify method that publishes an event of
 * that kind. Transactions and photo recall deliver to a consumer object passed with each
 * subscription, while the other categories raise events on this client.
 */
using System;

namespace TelmeVan.Access.Common.Services
{
	public interface IAccessEventClient
    {
        event EventHandler ServicesBecameAvailable;
        event EventHandler ServicesBecameUnavailable;

        bool IsConnectRequired { get; }
        bool IsAvailable { get; }

        void Connect();
        bool Connect(bool throwOnError);
        void Disconnect();
        bool Disconnect(bool throwOnError);

        void TestConnectivity();
        bool TestConnectivity(bool throwOnError);

        // Transactions

        void SubscribeToTransactionEvents(IAccessTransactionSubscriptionFilterSpec spec, IAccessTransactionConsumer consumer);
        /// <summary>
        /// Unsubscribing takes only the consumer, so the spec given when subscribing is not passed
        /// again.
        /// </summary>
        void UnsubscribeToTransactionEvents(IAccessTransactionConsumer consumer);

        // Hardware Status Updates
        event TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusEventHandler HardwareStatusEventReceived;
        /// <summary>
        /// Subscribing takes a filter spec, but the unsubscribe method below takes no argument, so
        /// it cannot pick out one of several specs.
        /// </summary>
        void SubscribeToHardwareStatusEvents(TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec spec);
        void UnsubscribeToHardwareStatusEvents();

        // Alarm Acknowledgement Updates
        event TelmeVan.Access.Eventing.AlarmAckUpdates.AccessAlarmAckUpdateEventHandler AlarmAckUpdateEventReceived;
        void NotifyAlarmAckUpdateEvent();
        void SubscribeToAlarmAckUpdateEvents();
        void UnsubscribeToAlarmAckUpdateEvents();

        // Elevator Floor Updates
        event TelmeVan.Access.Eventing.ElevatorFloorUpdates.AccessElevatorFloorUpdateEventHandler ElevatorFloorUpdateEventReceived;
        void NotifyElevatorFloorUpdateEvent(short pointID, bool freeAccess);
        void SubscribeToElevatorFloorUpdateEvents();
        void UnsubscribeToElevatorFloorUpdateEvents();

        // SQL Connection Updates
        event TelmeVan.Access.Eventing.SQLConnectionUpdates.AccessSQLConnectionUpdateEventHandler SqlConnectionUpdateEventReceived;
        void NotifySqlConnectionUpdateEvent(bool hasConnection);
        void SubscribeToSqlConnectionUpdateEvents();
        void UnsubscribeToSqlConnectionUpdateEvents();

		// Client Actions (NS/MapID)
        event TelmeVan.Access.Eventing.ClientAction.ClientActionEventHandler ClientActionEventReceived;
        void NotifyClientActionEvent(short namespaceId, short mapId);
        void SubscribeToClientActionEvents();
        void UnsubscribeToClientActionEvents();

        // Plugin Client Events (ActionID, Action Configuration)
        event TelmeVan.Access.Eventing.Plugin.AccessPluginClientEventHandler PluginClientEventReceived;
        void SubscribeToPluginClientEvents();
        void UnsubscribeToPluginClientEvents();
        void NotifyPluginClientEvent(TelmeVan.Access.Eventing.Plugin.AccessPluginClientEvent pluginEvent);

        /// <summary>
        /// Photo recall uses the consumer interface from TelmeVan.Access.Services rather than an
        /// event on this client.
        /// </summary>
        void SubscribeToPhotoRecallEvents(TelmeVan.Access.Eventing.PhotoRecall.AccessPhotoRecallSubscriptionFilterSpec spec, TelmeVan.Access.Services.IAccessPhotoRecallConsumer consumer);
        void UnsubscribeToPhotoRecallEvents(TelmeVan.Access.Services.IAccessPhotoRecallConsumer consumer);
    }
}
