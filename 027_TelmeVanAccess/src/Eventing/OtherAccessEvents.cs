/*
 * Defines the remaining access event families, each a serializable AccessEvent at Priority.Low
 * with an EventArgs class for listeners. The elevator floor, SQL connection and client action
 * events travel uncompressed, and their args hold the event directly. The plug-in client, queued
 * command, plug-in device update, plug-in device state and bunch command events each have a
 * compress method that gzips the event into a matching compressed event, whose decompress method
 * restores it. Their args hold only the compressed form; they decompress it on the first read of
 * Event and keep the result.
 */
using System;
using System.IO;
using TelmeVan.Logging;

// The event families of the access event services whose classes no part holds, written from
// IAccessEventNotificationServices, AccessEventClientBase and the listener interfaces.

namespace TelmeVan.Access.Eventing.ElevatorFloorUpdates
{
    /// <summary>
    /// Carries a point id and a free-access flag; it has no compress method, so listeners receive
    /// it as is through AccessElevatorFloorUpdateEventArgs.
    /// </summary>
    [Serializable]
    public class AccessElevatorFloorUpdateEvent : AccessEvent
    {
        public short PointID { get; private set; }
        public bool FreeAccess { get; private set; }

        public AccessElevatorFloorUpdateEvent(short pointID, bool freeAccess) : base(Priority.Low)
        {
            PointID = pointID;
            FreeAccess = freeAccess;
        }

        public override string GetShortDescription()
        {
            // With PointID 5 this gives "Elevator Floor Update 5".
            return string.Format("Elevator Floor Update {0}", PointID);
        }
    }

    /// <summary>
    /// Holds the event directly, so there is no decompression step and no caching.
    /// </summary>
    public class AccessElevatorFloorUpdateEventArgs : EventArgs
    {
        public AccessElevatorFloorUpdateEvent Event { get; private set; }
        public AccessElevatorFloorUpdateEventArgs(AccessElevatorFloorUpdateEvent e) { Event = e; }
    }
}

namespace TelmeVan.Access.Eventing.SQLConnectionUpdates
{
    /// <summary>
    /// Reports whether a SQL connection is present; like the elevator event, it is sent
    /// uncompressed.
    /// </summary>
    [Serializable]
    public class AccessSQLConnectionUpdateEvent : AccessEvent
    {
        public bool HasConnection { get; private set; }

        public AccessSQLConnectionUpdateEvent(bool hasConnection) : base(Priority.Low)
        {
            HasConnection = hasConnection;
        }

        public override string GetShortDescription()
        {
            // A bool formats as True or False, so a live connection gives "SQL Connection Update
            // True".
            return string.Format("SQL Connection Update {0}", HasConnection);
        }
    }

    public class AccessSQLConnectionUpdateEventArgs : EventArgs
    {
        public AccessSQLConnectionUpdateEvent Event { get; private set; }
        public AccessSQLConnectionUpdateEventArgs(AccessSQLConnectionUpdateEvent e) { Event = e; }
    }
}

namespace TelmeVan.Access.Eventing.ClientAction
{
    /// <summary>
    /// Names a namespace and a map by id; it is sent uncompressed, like the two events above.
    /// </summary>
    [Serializable]
    public class ClientActionEvent : AccessEvent
    {
        public short NamespaceId { get; private set; }
        public short MapId { get; private set; }

        public ClientActionEvent(short namespaceId, short mapId) : base(Priority.Low)
        {
            NamespaceId = namespaceId;
            MapId = mapId;
        }

        public override string GetShortDescription()
        {
            // With namespace 3 and map 7 this gives "Client Action 3/7".
            return string.Format("Client Action {0}/{1}", NamespaceId, MapId);
        }
    }

    public class ClientActionEventArgs : EventArgs
    {
        public ClientActionEvent Event { get; private set; }
        public ClientActionEventArgs(ClientActionEvent e) { Event = e; }
    }
}

namespace TelmeVan.Access.Eventing.Plugin
{
    /// <summary>A plug-in action for the clients: the action and its device and action configurations (AccessPluginClientHandler).</summary>
    [Serializable]
    public class AccessPluginClientEvent : AccessEvent
    {
        /// <summary>
        /// The constructor does not check the two configuration strings, so they may be null; they
        /// are serialized unchanged.
        /// </summary>
        public short ActionId { get; private set; }
        public string DeviceConfiguration { get; private set; }
        public string ActionConfiguration { get; private set; }

        public AccessPluginClientEvent(short actionId, string deviceConfiguration, string actionConfiguration) : base(Priority.Low)
        {
            ActionId = actionId;
            DeviceConfiguration = deviceConfiguration;
            ActionConfiguration = actionConfiguration;
        }

        public AccessPluginClientCompressedEvent CompressPluginClientEvent()
        {
            long length;
            // The stream is disposed only after the constructor has copied its bytes with ToArray,
            // so disposing it does not lose the payload.
            using (var stream = Compress(this, out length))
                return new AccessPluginClientCompressedEvent(stream, length);
        }

        public override string GetShortDescription()
        {
            return string.Format("Plugin Client Action {0}", ActionId);
        }
    }

    /// <summary>
    /// Holds the gzipped AccessPluginClientEvent; DecompressPluginClientEvent turns it back into a
    /// new event object.
    /// </summary>
    [Serializable]
    public class AccessPluginClientCompressedEvent : AccessCompressedEvent
    {
        public AccessPluginClientCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(compressedMemoryStream, originalLength) { }

        public AccessPluginClientEvent DecompressPluginClientEvent()
        {
            return DecompressEvent<AccessPluginClientEvent>();
        }
    }

    public class AccessPluginClientEventArgs : EventArgs
    {
        private AccessPluginClientEvent _event;
        public AccessPluginClientCompressedEvent CompressedEvent { get; private set; }
        /// <summary>
        /// The first read decompresses the event and stores it in _event, so later reads return
        /// that same object without decompressing again. If decompression throws, _event stays null
        /// and the next read tries again. A null CompressedEvent makes the first read throw
        /// NullReferenceException.
        /// </summary>
        public AccessPluginClientEvent Event { get { return _event ?? (_event = CompressedEvent.DecompressPluginClientEvent()); } }
        public AccessPluginClientEventArgs(AccessPluginClientCompressedEvent e) { CompressedEvent = e; }
    }
}

namespace TelmeVan.Access.Eventing.QueuedCommands
{
    /// <summary>A change of a controller's queue of commands (table MercuryCommandQueue).</summary>
    [Serializable]
    public class QueuedCommandUpdateEvent : AccessEvent
    {
        /// <summary>
        /// All the setters are public, so a sender can fill the other queue fields after
        /// construction and before compressing.
        /// </summary>
        public QueueAction Action { get; set; }
        public string CommandDetails { get; set; }
        public short CommandNumber { get; set; }
        public short ControllerId { get; set; }
        public DateTime DateQueued { get; set; }
        public int QueueIdx { get; set; }

        /// <summary>The queue of a controller is to be replaced by a download.</summary>
        public QueuedCommandUpdateEvent(short controllerId) : base(Priority.Low)
        {
            // Only Action and ControllerId are set here. CommandDetails stays null, CommandNumber
            // and QueueIdx stay 0, and DateQueued stays DateTime.MinValue until assigned.
            Action = QueueAction.DownloadController;
            ControllerId = controllerId;
        }

        /// <summary>
        /// The current property values are serialized, so fields must be assigned before this call;
        /// changes made afterwards are not in the compressed copy.
        /// </summary>
        public QueuedCommandUpdateCompressedEvent CompressPluginClientEvent()
        {
            long length;
            using (var stream = Compress(this, out length))
                return new QueuedCommandUpdateCompressedEvent(stream, length);
        }

        public override string GetShortDescription()
        {
            // For controller 4 built with this constructor, this gives "Queued Command
            // DownloadController 4", because the enum formats as its member name.
            return string.Format("Queued Command {0} {1}", Action, ControllerId);
        }
    }

    [Serializable]
    public class QueuedCommandUpdateCompressedEvent : AccessCompressedEvent
    {
        public QueuedCommandUpdateCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(compressedMemoryStream, originalLength) { }

        public QueuedCommandUpdateEvent DecompressQueuedCommandUpdateEvent()
        {
            return DecompressEvent<QueuedCommandUpdateEvent>();
        }
    }

    public class QueuedCommandUpdateEventArgs : EventArgs
    {
        private QueuedCommandUpdateEvent _event;
        public QueuedCommandUpdateCompressedEvent CompressedEvent { get; private set; }
        /// <summary>
        /// As with the plug-in client args, the event is decompressed on the first read and reused
        /// on every later read.
        /// </summary>
        public QueuedCommandUpdateEvent Event { get { return _event ?? (_event = CompressedEvent.DecompressQueuedCommandUpdateEvent()); } }
        public QueuedCommandUpdateEventArgs(QueuedCommandUpdateCompressedEvent e) { CompressedEvent = e; }
    }
}

namespace TelmeVan.Access.Eventing.PluginDeviceStateUpdate
{
    /// <summary>A plug-in device was added, deleted or had its view permission changed.</summary>
    [Serializable]
    public class PluginDeviceStateUpdateEvent : AccessEvent
    {
        public short NamespaceId { get; private set; }
        public short NodeId { get; private set; }
        public string DeviceConfiguration { get; private set; }
        /// <summary>
        /// Action records whether the device was added, deleted or had its view permission changed;
        /// listeners tell the three cases apart with it.
        /// </summary>
        public PluginDeviceStateUpdateAction Action { get; private set; }

        public PluginDeviceStateUpdateEvent(short namespaceId, short nodeId, string deviceConfiguration, PluginDeviceStateUpdateAction action)
            : base(Priority.Low)
        {
            NamespaceId = namespaceId;
            NodeId = nodeId;
            DeviceConfiguration = deviceConfiguration;
            Action = action;
        }

        /// <summary>
        /// The same pattern as above: the compressed event keeps its own byte copy, so disposing
        /// the stream here leaves it intact.
        /// </summary>
        public PluginDeviceStateUpdateCompressedEvent CompressPluginDeviceStateUpdateEvent()
        {
            long length;
            using (var stream = Compress(this, out length))
                return new PluginDeviceStateUpdateCompressedEvent(stream, length);
        }

        public override string GetShortDescription()
        {
            // With namespace 2 and node 10 the text starts "Plugin Device State Update 2/10",
            // followed by the action's enum name.
            return string.Format("Plugin Device State Update {0}/{1} {2}", NamespaceId, NodeId, Action);
        }
    }

    [Serializable]
    public class PluginDeviceStateUpdateCompressedEvent : AccessCompressedEvent
    {
        public PluginDeviceStateUpdateCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(compressedMemoryStream, originalLength) { }

        public PluginDeviceStateUpdateEvent DecompressPluginDeviceStateUpdateEvent()
        {
            return DecompressEvent<PluginDeviceStateUpdateEvent>();
        }
    }

    public class PluginDeviceStateUpdateEventArgs : EventArgs
    {
        private PluginDeviceStateUpdateEvent _event;
        public PluginDeviceStateUpdateCompressedEvent CompressedEvent { get; private set; }
        /// <summary>
        /// Decompression happens on the first read of Event only; reading CompressedEvent never
        /// decompresses.
        /// </summary>
        public PluginDeviceStateUpdateEvent Event { get { return _event ?? (_event = CompressedEvent.DecompressPluginDeviceStateUpdateEvent()); } }
        public PluginDeviceStateUpdateEventArgs(PluginDeviceStateUpdateCompressedEvent e) { CompressedEvent = e; }
    }
}

namespace TelmeVan.Access.Eventing.PluginDeviceStateChanged
{
    /// <summary>The state of a monitored plug-in device changed (keyed by namespace and device configuration).</summary>
    [Serializable]
    public class PluginDeviceStateChangedEvent : AccessEvent
    {
        /// <summary>
        /// Unlike the update event, this one names the device by namespace and configuration string
        /// rather than by a node id.
        /// </summary>
        public short NamespaceId { get; private set; }
        public string DeviceConfiguration { get; private set; }
        public short State { get; private set; }

        public PluginDeviceStateChangedEvent(short namespaceId, string deviceConfiguration, short state) : base(Priority.Low)
        {
            NamespaceId = namespaceId;
            DeviceConfiguration = deviceConfiguration;
            State = state;
        }

        public PluginDeviceStateChangedCompressedEvent CompressPluginDeviceStateChangedEvent()
        {
            long length;
            using (var stream = Compress(this, out length))
                return new PluginDeviceStateChangedCompressedEvent(stream, length);
        }

        public override string GetShortDescription()
        {
            // The whole configuration string is placed in the text, so a long configuration gives
            // a long description.
            return string.Format("Plugin Device State {0}/{1} {2}", NamespaceId, DeviceConfiguration, State);
        }
    }

    [Serializable]
    public class PluginDeviceStateChangedCompressedEvent : AccessCompressedEvent
    {
        public PluginDeviceStateChangedCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(compressedMemoryStream, originalLength) { }

        public PluginDeviceStateChangedEvent DecompressPluginDeviceStateChangedEvent()
        {
            return DecompressEvent<PluginDeviceStateChangedEvent>();
        }
    }

    public class PluginDeviceStateChangedEventArgs : EventArgs
    {
        private PluginDeviceStateChangedEvent _event;
        public PluginDeviceStateChangedCompressedEvent CompressedEvent { get; private set; }
        /// <summary>
        /// The event is decompressed once on the first read and cached in _event for later reads.
        /// </summary>
        public PluginDeviceStateChangedEvent Event { get { return _event ?? (_event = CompressedEvent.DecompressPluginDeviceStateChangedEvent()); } }
        public PluginDeviceStateChangedEventArgs(PluginDeviceStateChangedCompressedEvent e) { CompressedEvent = e; }
    }
}

namespace TelmeVan.Access.Eventing.BunchCommands
{
    using System.Collections.Generic;
    using TelmeVan.Access.Common.DownloadStatus;

    /// <summary>
    /// Progress of a card download that a client asked the access system manager for
    /// (DownloadCards with the client's session id): its status and the log lines so far.
    /// </summary>
    [Serializable]
    public class BunchCommandsEvent : AccessEvent
    {
        /// <summary>
        /// The client session id ties each progress event to the session that asked for the
        /// download, so a client can ignore progress meant for other sessions.
        /// </summary>
        public Guid ClientSessionId { get; private set; }
        public int DownloadStatus { get; private set; }
        public List<BriefLogItem> LogItems { get; private set; }

        public BunchCommandsEvent(Guid clientSessionId, int downloadStatus, List<BriefLogItem> logItems) : base(Priority.Low)
        {
            ClientSessionId = clientSessionId;
            DownloadStatus = downloadStatus;
            // A null list becomes an empty one, so LogItems is never null after construction and
            // readers can iterate it without a check.
            LogItems = logItems ?? new List<BriefLogItem>();
        }

        /// <summary>
        /// The log items are serialized with the event, so the compressed size grows with their
        /// count; BinaryFormatter throws a SerializationException if BriefLogItem is not
        /// serializable.
        /// </summary>
        public BunchCommandsCompressedEvent CompressBunchCommandsEvent()
        {
            long length;
            using (var stream = Compress(this, out length))
                return new BunchCommandsCompressedEvent(stream, length);
        }

        public override string GetShortDescription()
        {
            // The Guid prints in its default hyphenated form, followed by the status as a plain
            // number.
            return string.Format("Bunch Commands {0} {1}", ClientSessionId, DownloadStatus);
        }
    }

    [Serializable]
    public class BunchCommandsCompressedEvent : AccessCompressedEvent
    {
        public BunchCommandsCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(compressedMemoryStream, originalLength) { }

        public BunchCommandsEvent DecompressBunchCommandsEvent()
        {
            return DecompressEvent<BunchCommandsEvent>();
        }
    }

    public class BunchCommandsEventArgs : EventArgs
    {
        private BunchCommandsEvent _event;
        public BunchCommandsCompressedEvent CompressedEvent { get; private set; }
        /// <summary>
        /// The log list is rebuilt only on the first read of Event; later reads return the same
        /// cached event and list.
        /// </summary>
        public BunchCommandsEvent Event { get { return _event ?? (_event = CompressedEvent.DecompressBunchCommandsEvent()); } }
        public BunchCommandsEventArgs(BunchCommandsCompressedEvent e) { CompressedEvent = e; }
    }
}
