/*
 * Connects a client to the access event notification services, keeping the subscriptions alive and
 * passing incoming events to local handlers. Each event kind has a subscribe, an unsubscribe and a
 * notify method that forward to the service proxy from GetAssertedServices, plus a HandleEvent
 * callback. Each HandleEvent wraps the event in an args object and raises the matching .NET event
 * through RaiseEventSynchronousMarshalled. Transaction, photo recall and hardware status
 * subscriptions keep a filter spec in a field. A companion IStoppable reader reports the client as
 * stopped when neither the transaction spec nor the photo recall spec is set.
 */
#region

using System;
using System.ComponentModel;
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
using TelmeVan.Orchestration;
using TelmeVan.Services;

#endregion

namespace TelmeVan.Access.Eventing
{
    #region "AccessEventClientBase"

    /// <summary>
    /// Passes itself as the listener in every subscribe call, so the service calls back into the
    /// HandleEvent overloads below. Subclasses must supply HandleEvent for transaction events;
    /// every other event kind is handled here.
    /// </summary>
    public abstract class AccessEventClientBase :
            ApplicationServicesClientBase,
            IAccessTransactionEventListener,
            IAccessHardwareStatusEventListener,
            IAccessAlarmAckUpdateEventListener,
            IAccessElevatorFloorUpdateEventListener,
            IAccessPhotoRecallEventListener,
            IAccessPluginClientEventListener,
            IQueuedCommandUpdateEventListener,
            IPluginDeviceStateUpdateEventListener,
            IPluginDeviceStateChangedEventListener,
            IBunchCommandsEventListener,
            IAccessSQLConnectionUpdateEventListener, 
            IClientActionEventListener
    {
        /// <summary>
        /// Set once in the constructor to a new GUID string, so each instance gets its own value.
        /// It is never changed afterwards.
        /// </summary>
        private string _id;
        /// <summary>
        /// The transaction spec in force, or null when no transaction subscription is held.
        /// Subscribe re-sends it, and the stoppable reader checks it.
        /// </summary>
        private AccessTransactionSubscriptionFilterSpec _transactionFilterSpec;
        private AccessPhotoRecallSubscriptionFilterSpec _photoRecallFilterSpec;
        /// <summary>
        /// Created once with a reference to this client. It reads the filter specs live and keeps
        /// no copy of them.
        /// </summary>
        private TransactionReceivedEventIsStoppableReader _isStoppableReader;
        /// <summary>
        /// Unlike the transaction and photo recall specs, this one can grow: each non-null
        /// subscribe passes the stored spec to the new spec's AddTo.
        /// </summary>
        private AccessHardwareStatusFilterSpec _hardwareStatusFilterSpec;
        /// <summary>
        /// Each event below is raised only through RaiseEventSynchronousMarshalled with its full
        /// invocation list. Handlers receive the client as the first argument and the args object
        /// as the second.
        /// </summary>
        public event AccessHardwareStatusEventHandler HardwareStatusEventReceived;
        public event AccessAlarmAckUpdateEventHandler AlarmAckUpdateEventReceived;
        public event AccessElevatorFloorUpdateEventHandler ElevatorFloorUpdateEventReceived;
        public event AccessSQLConnectionUpdateEventHandler SqlConnectionUpdateEventReceived;
        public event ClientActionEventHandler ClientActionEventReceived;

        public event QueuedCommandUpdateEventHandler QueuedCommandUpdateEventReceived;

        public event PluginDeviceStateUpdateEventHandler PluginDeviceStateUpdateEventReceived;

        public event PluginDeviceStateChangedEventHandler PluginDeviceStateChangedEventReceived;

        public event AccessPluginClientEventHandler PluginClientEventReceived;

        public event AccessPhotoRecallEventHandler PhotoRecallEventReceived;

        public event BunchCommandsEventHandler BunchCommandsEventReceived;
        /// <summary>
        /// Every filter spec starts as null, so a new client counts as stopped until a transaction
        /// or photo recall subscription is made.
        /// </summary>
        protected AccessEventClientBase(ServicesUrl url)
                : base(url)
        {
            _id = Guid.NewGuid().ToString();
            _transactionFilterSpec = null;
            _photoRecallFilterSpec = null;
            _hardwareStatusFilterSpec = null;
            // Passing this from inside the constructor is possible because the reader only stores
            // the reference and reads from it later.
            _isStoppableReader = new TransactionReceivedEventIsStoppableReader(this);
        }

        #region "IApplicationServicesClient Members"

        /// <summary>
        /// Fixed name of the service this client binds to; the base class receives it through this
        /// override.
        /// </summary>
        public override string ServicesName
        {
            get
            {
                return "AccessEventServices";
            }
        }
        /// <summary>
        /// Must match the cast in GetAssertedServices below; otherwise every call to the service
        /// proxy would fail at the cast.
        /// </summary>
        public override Type ServicesType
        {
            get
            {
                return typeof(IAccessEventNotificationServices);
            }
        }
        public string ID
        {
            get
            { return _id; }
        }

        /// <summary>
        /// Exposed to subclasses as IStoppable only, so they can ask whether the client is stopped
        /// but cannot change the reader.
        /// </summary>
        protected IStoppable IsStoppableReader
        {
            get { return _isStoppableReader; }
        }

        [Localizable(false)]
        protected override void Subscribe()
        {
            System.Diagnostics.Trace.WriteLine("AccessEventClientBase.Subscribe begin");
            // The base subscription runs first, and only then are the stored transaction and photo
            // recall specs re-sent. The hardware status spec is not re-sent here.
            base.Subscribe();
            // A null spec means no transaction subscription was requested, so nothing is sent for
            // it.
            if (TransactionFilterSpec != null)
            {
                SubscribeToTransactionEvents_Protected(TransactionFilterSpec);
            }
            if (PhotoRecallFilterSpec != null)
            {
                SubscribeToPhotoRecallEvents_Protected(PhotoRecallFilterSpec);
            }
            System.Diagnostics.Trace.WriteLine("AccessEventClientBase.Subscribe end");
        }

        /// <summary>
        /// Both helpers below set their spec to null. After this, a later Subscribe has nothing
        /// stored to re-send until the specs are set again.
        /// </summary>
        protected override void Unsubscribe()
        {
            System.Diagnostics.Trace.WriteLine("AccessEventClientBase.Unsubscribe begin");
            base.Unsubscribe();
            UnsubscribeToTransactionEvents_Protected();
            UnsubscribeToPhotoRecallEvents_Protected();
            System.Diagnostics.Trace.WriteLine("AccessEventClientBase.Unsubscribe end");
        }

        /// <summary>
        /// Hides the base method and casts its result to the notification service interface, so
        /// each caller can reach the typed methods directly. The description names the action for
        /// the base call.
        /// </summary>
        protected IAccessEventNotificationServices GetAssertedServices([Localizable(false)] string actionDescription)
        {
            return (IAccessEventNotificationServices)
                base.GetAssertedServices(actionDescription);
        }
        #endregion

        #region "AccessTransactionEventClient"

        public AccessTransactionSubscriptionFilterSpec TransactionFilterSpec
        {
            get
            { return _transactionFilterSpec; }
        }

        /// <summary>
        /// Only stores the spec and sends nothing to the service. Callers that need the service
        /// updated use the subscribe or unsubscribe helpers.
        /// </summary>
        protected void SetTransactionFilterSpec(AccessTransactionSubscriptionFilterSpec spec)
        {
            _transactionFilterSpec = spec;
        }

        /// <summary>
        /// Passing null does not subscribe; it falls through to unsubscribing. A non-null spec
        /// replaces any stored spec, because nothing is merged here.
        /// </summary>
        protected void SubscribeToTransactionEvents_Protected(AccessTransactionSubscriptionFilterSpec spec)
        {
            if (spec != null)
            {
                // The spec is stored before the service call. If that call throws, the client
                // still holds the spec, and Subscribe will try it again.
                SetTransactionFilterSpec(spec);
                GetAssertedServices("Subscribe to transactions")
                        .SubscribeToTransactionEvents(spec, this);
            }
            else
            {
                UnsubscribeToTransactionEvents_Protected();
            }
        }

        /// <summary>
        /// The service unsubscribe is sent in both branches. The spec check only decides whether
        /// there is a stored spec to clear first.
        /// </summary>
        protected void UnsubscribeToTransactionEvents_Protected()
        {
            if (TransactionFilterSpec != null)
            {
                SetTransactionFilterSpec(null);
                this.GetAssertedServices("Unsubscribe to transactions")
                        .UnsubscribeToTransactionEvents(this);
            }
            else
            {
                // With no stored spec, the unsubscribe is still sent, so repeat calls each reach
                // the service.
                this.GetAssertedServices("Unsubscribe to transactions").UnsubscribeToTransactionEvents(this);
            }
        }

        /// <summary>
        /// Transaction events have no .NET event in this class, so each subclass decides how to
        /// deliver them.
        /// </summary>
        public abstract void HandleEvent(AccessTransactionCompressedEvent e);
        #endregion

        #region "AccessHardwareStatusEventClient"
        public AccessHardwareStatusFilterSpec HardwareStatusFilterSpec
        {
            get
            { return _hardwareStatusFilterSpec; }
        }

        protected void SetHardwareStatusFilterSpec(AccessHardwareStatusFilterSpec spec)
        {
            _hardwareStatusFilterSpec = spec;
        }



        /// <summary>
        /// Example: subscribing with spec A stores A and sends A. Subscribing next with B calls
        /// B.AddTo(A) and sends A again, so the service always gets the stored spec object. A null
        /// spec unsubscribes instead.
        /// </summary>
        public void SubscribeToHardwareStatusEvents(AccessHardwareStatusFilterSpec spec)
        {
            if (spec != null)
            {
                if (_hardwareStatusFilterSpec != null)
                {
                    spec.AddTo(_hardwareStatusFilterSpec);
                }
                else
                {
                    _hardwareStatusFilterSpec = spec;
                }

                // This sends the stored field, not the spec passed in, so after a merge the
                // service gets the combined object.
                GetAssertedServices("Subscribe to Hardware Status")
                        .SubscribeToHardwareStatusEvents(_hardwareStatusFilterSpec, this);
            }
            else
            {
                UnsubscribeToHardwareStatusEvents();
            }
        }

        /// <summary>
        /// Unlike the transaction and photo recall helpers, this sends nothing when no spec is
        /// stored. Clearing the spec also makes OnHardwareStatusEventReceived drop later events.
        /// </summary>
        public void UnsubscribeToHardwareStatusEvents()
        {
            if (HardwareStatusFilterSpec != null)
            {
                SetHardwareStatusFilterSpec(null);
                GetAssertedServices("Unsubscribe to Hardware Status")
                        .UnsubscribeToHardwareStatusEvents(this);
            }
        }

        /// <summary>
        /// Sends the given fields to the service for distribution. It does not need a subscription
        /// on this client.
        /// </summary>
        public void NotifyHardwareStatusEvent(AccessHardwareStatusFilterFields fields)
        {
            GetAssertedServices("Notify")
                    .NotifyHardwareStatusEvent(fields);
        }

        /// <summary>
        /// Called by the service through IAccessHardwareStatusEventListener with the compressed
        /// event.
        /// </summary>
        public void HandleEvent(AccessHardwareStatusCompressedEvent e)
        {
            OnHardwareStatusEventReceived(new AccessHardwareStatusEventArgs(e));
        }

        protected virtual void OnHardwareStatusEventReceived(AccessHardwareStatusEventArgs args)
        {
            // Events that arrive after unsubscribing, or while no handler is attached, are dropped
            // and are not decompressed.
            if (HardwareStatusFilterSpec != null && HardwareStatusEventReceived != null)
            {
                // Only this event kind calls DecompressHardwareStatusEvent before raising. The
                // result goes to handlers as a third argument, after the client and the args.
                AccessHardwareStatusEvent hwStatusEvent = args.Event.DecompressHardwareStatusEvent();
                object[] eventParameters = new object[] { this, args, hwStatusEvent };

                RaiseEventSynchronousMarshalled(HardwareStatusEventReceived.GetInvocationList(), eventParameters);
            }
        }

        #endregion

        #region AccessAlarmAckUpdateEventClient/IAccessAlarmAckUpdateEventListener

        /// <summary>
        /// Alarm ack updates take no filter and store no state. Subscribe and unsubscribe are
        /// forwarded directly, and repeat calls each reach the service.
        /// </summary>
        public void SubscribeToAlarmAckUpdateEvents()
        {
            GetAssertedServices("Subscribe to Alarm Ack Update")
                    .SubscribeToAlarmAckUpdateEvents(this);
        }

        public void UnsubscribeToAlarmAckUpdateEvents()
        {
            GetAssertedServices("Unsubscribe to Alarm Ack Update")
                    .UnsubscribeToAlarmAckUpdateEvents(this);
        }

        /// <summary>
        /// Sends an update with no payload; listeners receive the event through HandleEvent below.
        /// </summary>
        public void NotifyAlarmAckUpdateEvent()
        {
            GetAssertedServices("Notify")
                    .NotifyAlarmAckUpdateEvent();
        }

        public void HandleEvent(AccessAlarmAckUpdateEvent e)
        {
            OnAlarmAckUpdateEventReceived(new AccessAlarmAckUpdateEventArgs(e));
        }

        /// <summary>
        /// The args wrap the event as received; nothing is decompressed for this event kind.
        /// </summary>
        protected virtual void OnAlarmAckUpdateEventReceived(AccessAlarmAckUpdateEventArgs args)
        {
            if (AlarmAckUpdateEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    AlarmAckUpdateEventReceived.GetInvocationList(),
                    new object[] { this, args });
            }
        }
        #endregion

        #region AccessElevatorFloorUpdateEventClient / IAccessElevatorFloorUpdateEventListener

        /// <summary>
        /// Like alarm ack updates, these subscriptions take no filter and are not re-sent by
        /// Subscribe.
        /// </summary>
        public void SubscribeToElevatorFloorUpdateEvents()
        {
            GetAssertedServices("Subscribe to Elevator Floor Update")
                    .SubscribeToElevatorFloorUpdateEvents(this);
        }

        public void UnsubscribeToElevatorFloorUpdateEvents()
        {
            GetAssertedServices("Unsubscribe to Elevator Floor Update")
                    .UnsubscribeToElevatorFloorUpdateEvents(this);
        }

        /// <summary>
        /// The point ID and the free access flag go to the service unchanged.
        /// </summary>
        public void NotifyElevatorFloorUpdateEvent(short pointID, bool freeAccess)
        {
            GetAssertedServices("Notify")
                    .NotifyElevatorFloorUpdateEvent(pointID, freeAccess);
        }

        public void HandleEvent(AccessElevatorFloorUpdateEvent e)
        {
            OnElevatorFloorUpdateEventReceived(new AccessElevatorFloorUpdateEventArgs(e));
        }

        protected virtual void OnElevatorFloorUpdateEventReceived(AccessElevatorFloorUpdateEventArgs args)
        {
            if (ElevatorFloorUpdateEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    ElevatorFloorUpdateEventReceived.GetInvocationList(),
                    new object[] { this, args });
            }
        }
        #endregion

        #region SQL Connection methods/IAccessSQLConnectionUpdateEventListener

        /// <summary>
        /// The unsubscribe below sends the SQL connection update unsubscribe.
        /// </summary>
        public void SubscribeToSqlConnectionUpdateEvents()
        {
            // No filter is stored for SQL connection updates, so a reconnect through Subscribe
            // does not restore this subscription on its own.
            GetAssertedServices("Subscribe to SQL Connection Update")
                    .SubscribeToSqlConnectionUpdateEvents(this);
        }

        public void UnsubscribeToSqlConnectionUpdateEvents()
        {
            GetAssertedServices("Unsubscribe to SQLConnection Update")
                    .UnsubscribeToSqlConnectionUpdateEvents(this);
        }

        /// <summary>
        /// The flag is forwarded as given; subscribed clients get it back through HandleEvent.
        /// </summary>
        public void NotifySqlConnectionUpdateEvent(bool hasConnection)
        {
            GetAssertedServices("Notify")
                .NotifySqlConnectionUpdateEvent(hasConnection);
        }

        public void HandleEvent(AccessSQLConnectionUpdateEvent e)
        {
            OnSqlConnectionUpdateEventReceived(new AccessSQLConnectionUpdateEventArgs(e));
        }

        protected virtual void OnSqlConnectionUpdateEventReceived(AccessSQLConnectionUpdateEventArgs args)
        {
            if (SqlConnectionUpdateEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    SqlConnectionUpdateEventReceived.GetInvocationList(),
                    new object[] { this, args });
            }
        }
        #endregion

        #region Client Action methods/IClientActionEventListener

        /// <summary>
        /// Client action subscriptions are forwarded with this client as listener and keep no local
        /// state.
        /// </summary>
        public void SubscribeToClientActionEvents()
        {
            GetAssertedServices("Subscribe to Client Action")
                    .SubscribeToClientActionEvents(this);
        }

        public void UnsubscribeToClientActionEvents()
        {
            GetAssertedServices("Unsubscribe to Client Action")
                    .UnsubscribeToClientActionEvents(this);
        }

        /// <summary>
        /// Both IDs are passed through unchanged to the service.
        /// </summary>
        public void NotifyClientActionEvent(short namespaceId,short mapId)
        {
            GetAssertedServices("Notify")
                    .NotifyClientActionEvent(namespaceId,mapId);
        }

        public void HandleEvent(ClientActionEvent e)
        {
            OnClientActionEventReceived(new ClientActionEventArgs(e));
        }

        protected virtual void OnClientActionEventReceived(ClientActionEventArgs args)
        {
            if (ClientActionEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    ClientActionEventReceived.GetInvocationList(),
                    new object[] { this, args });
            }
        }
        #endregion

        #region AccessQueuedCommandEventClient

        /// <summary>
        /// The service method names drop "Update", but these map one to one onto this client's
        /// methods.
        /// </summary>
        public void SubscribeToQueuedCommandUpdateEvents()
        {
            GetAssertedServices("Subscribe to Queued Command Update")
                .SubscribeToQueuedCommandEvents(this);
        }

        public void UnsubscribeToQueuedCommandUpdateEvents()
        {
            GetAssertedServices("Unsubscribe to Queued Command Update")
                    .UnsubscribeToQueuedCommandEvents(this);
        }

        public void NotifyQueuedCommandUpdateEvent(QueuedCommandUpdateCompressedEvent commandEvent)
        {
            GetAssertedServices("Notify")
                .NotifyQueuedCommandEvent(commandEvent);
        }

        public void HandleEvent(QueuedCommandUpdateCompressedEvent compressedEvent)
        {
            OnQueuedCommandUpdateEventReceived(new QueuedCommandUpdateEventArgs(compressedEvent));
        }

        /// <summary>
        /// Public and virtual, unlike most raisers here, so outside code can also trigger the event
        /// or override it.
        /// </summary>
        public virtual void OnQueuedCommandUpdateEventReceived(QueuedCommandUpdateEventArgs args)
        {
            if (QueuedCommandUpdateEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    QueuedCommandUpdateEventReceived.GetInvocationList(),
                    new object[]
                    {this, args});
            }
        }
        #endregion

        #region AccessPluginDeviceStateUpdateEventClient

        public void SubscribeToPluginDeviceStateUpdateEvents()
        {
            GetAssertedServices("Subscribe to Plugin Device State Update")
                .SubscribeToPluginDeviceStateUpdateEvents(this);
        }

        public void UnsubscribeToPluginDeviceStateUpdateEvents()
        {
            GetAssertedServices("Unsubscribe to Plugin Device State Update")
                    .UnsubscribeToPluginDeviceStateUpdateEvents(this);
        }

        /// <summary>
        /// Notify takes an uncompressed PluginDeviceStateUpdateEvent, while HandleEvent below
        /// receives the compressed form.
        /// </summary>
        public void NotifyPluginDeviceStateUpdateEvent(PluginDeviceStateUpdateEvent commandEvent)
        {
            GetAssertedServices("Notify")
                .NotifyPluginDeviceStateUpdateEvent(commandEvent);
        }

        public void HandleEvent(PluginDeviceStateUpdateCompressedEvent compressedEvent)
        {
            OnPluginDeviceStateUpdateEventReceived(new PluginDeviceStateUpdateEventArgs(compressedEvent));
        }

        public virtual void OnPluginDeviceStateUpdateEventReceived(PluginDeviceStateUpdateEventArgs args)
        {
            if (PluginDeviceStateUpdateEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    PluginDeviceStateUpdateEventReceived.GetInvocationList(),
                    new object[]
                    {this, args});
            }
        }
        #endregion

        #region AccessPluginDeviceStateChangedEvent
        public void SubscribeToPluginDeviceStateChangedEvents()
        {
            GetAssertedServices("Subscribe to Plugin Device State Changed")
                .SubscribeToPluginDeviceStateChangedEvents(this);
        }

        public void UnsubscribeToPluginDeviceStateChangedEvents()
        {
            GetAssertedServices("Unsubscribe to Plugin Device State Changed")
                    .UnsubscribeToPluginDeviceStateChangedEvents(this);
        }

        /// <summary>
        /// Registration is keyed by namespace ID and device config string, and unregistering takes
        /// the same pair.
        /// </summary>
        public void RegisterPluginStateMonitoring(short namespaceId, string deviceConfig)
        {
            GetAssertedServices("RegisterPluginStateMonitoring")
                .RegisterPluginStateMonitoring(namespaceId, deviceConfig);
        }

        public void UnRegisterPluginStateMonitoring(short namespaceId, string deviceConfig)
        {
            GetAssertedServices("UnRegisterPluginStateMonitoring")
                .UnRegisterPluginStateMonitoring(namespaceId, deviceConfig);
        }

        /// <summary>
        /// Returns the state as a short read from the service on each call; nothing is cached here.
        /// </summary>
        public short GetPluginDeviceState(short namespaceId, string deviceConfig)
        {
            return GetAssertedServices("Get Plugin Device State")
                .GetPluginDeviceState(namespaceId, deviceConfig);
        }

        public void HandleEvent(PluginDeviceStateChangedCompressedEvent compressedEvent)
        {
            OnPluginDeviceStateChangedEventReceived(new PluginDeviceStateChangedEventArgs(compressedEvent));
        }

        public virtual void OnPluginDeviceStateChangedEventReceived(PluginDeviceStateChangedEventArgs args)
        {
            if (PluginDeviceStateChangedEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    PluginDeviceStateChangedEventReceived.GetInvocationList(),
                    new object[]
                    {this, args});
            }
        }
        #endregion

        #region AccessPluginClientEventClient

        public void SubscribeToPluginClientEvents()
        {
            GetAssertedServices("Subscribe to Plugin Client Update")
                .SubscribeToPluginClientEvents(this);
        }

        public void UnsubscribeToPluginClientEvents()
        {
            GetAssertedServices("Unsubscribe to Plugin Client Update")
                    .UnsubscribeToPluginClientEvents(this);
        }

        public void NotifyPluginClientEvent(AccessPluginClientEvent pluginEvent)
        {
            GetAssertedServices("Notify")
                .NotifyPluginClientEvent(pluginEvent);
        }

        [Localizable(false)]
        public void HandleEvent(AccessPluginClientCompressedEvent e)
        {
            // Trace lines around the raise show whether a handler blocked or threw during
            // dispatch.
            System.Diagnostics.Trace.WriteLine("AccessEventClient.HandleEvent begin");
            OnPluginClientEventReceived(new AccessPluginClientEventArgs(e));
            System.Diagnostics.Trace.WriteLine("AccessEventClient.HandleEvent end");
        }

        [Localizable(false)]
        protected virtual void OnPluginClientEventReceived(AccessPluginClientEventArgs args)
        {
            System.Diagnostics.Trace.WriteLine("AccessEventClient.OnPluginClientEventReceived begin");
            // With no handlers attached, only the trace lines run and the event is dropped.
            if (PluginClientEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    PluginClientEventReceived.GetInvocationList(),
                    new object[] { this, args });
            }
            System.Diagnostics.Trace.WriteLine("AccessEventClient.OnPluginClientEventReceived end");
        }

        #endregion

        #region Photo Recall methods

        public AccessPhotoRecallSubscriptionFilterSpec PhotoRecallFilterSpec
        {
            get
            { return _photoRecallFilterSpec; }
        }

        protected void SetPhotoRecallFilterSpec(AccessPhotoRecallSubscriptionFilterSpec spec)
        {
            _photoRecallFilterSpec = spec;
        }

        /// <summary>
        /// Like the transaction helper, a null spec unsubscribes and a non-null spec replaces the
        /// stored one. The spec is stored before the service call.
        /// </summary>
        protected void SubscribeToPhotoRecallEvents_Protected(AccessPhotoRecallSubscriptionFilterSpec spec)
        {
            if (spec != null)
            {
                SetPhotoRecallFilterSpec(spec);
                GetAssertedServices("Subscribe to photo recall transactions")
                        .SubscribeToPhotoRecallEvents(spec, this);
            }
            else
            {
                UnsubscribeToPhotoRecallEvents_Protected();
            }
        }

        /// <summary>
        /// The unsubscribe is sent whether or not a spec was stored; the check only controls
        /// clearing the field.
        /// </summary>
        protected void UnsubscribeToPhotoRecallEvents_Protected()
        {
            if (PhotoRecallFilterSpec != null)
            {
                SetPhotoRecallFilterSpec(null);
                this.GetAssertedServices("Unsubscribe to photo recall transactions")
                        .UnsubscribeToPhotoRecallEvents(this);
            }
            else
            {
                this.GetAssertedServices("Unsubscribe to photo recall transactions").UnsubscribeToPhotoRecallEvents(this);
            }
        }


        /// <summary>
        /// Virtual, unlike most HandleEvent overloads, so subclasses can intercept photo recall
        /// events before the event is raised.
        /// </summary>
        public virtual void HandleEvent(AccessPhotoRecallCompressedEvent e)
        {
            OnPhotoRecallEventReceived(new AccessPhotoRecallEventArgs(e));
        }

        protected virtual void OnPhotoRecallEventReceived(AccessPhotoRecallEventArgs args)
        {
            if (PhotoRecallEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    PhotoRecallEventReceived.GetInvocationList(),
                    new object[] { this, args });
            }
        }

        #endregion

        #region Bunch commands from one client to other

        /// <summary>
        /// No filter is stored, so Subscribe does not restore this subscription.
        /// </summary>
        public void SubscribeToBunchCommandsEvents()
        {
            GetAssertedServices("Subscribe to BunchCommands")
                     .SubscribeToBunchCommandsEvents(this);
        }

        public void UnsubscribeToBunchCommandsEvents()
        {
            GetAssertedServices("Unsubscribe to BunchCommands")
                    .UnsubscribeToBunchCommandsEvents(this);
        }

        public void HandleEvent(BunchCommandsCompressedEvent compressedEvent)
        {
            OnBunchCommandsEventReceived(new BunchCommandsEventArgs(compressedEvent));
        }

        /// <summary>
        /// Takes the compressed event form, the same type the receivers get in HandleEvent.
        /// </summary>
        public void NotifyBunchCommandsEvent(BunchCommandsCompressedEvent commandEvent)
        {
            GetAssertedServices("Notify")
                .NotifyBunchCommandsEvent(commandEvent);
        }

        public virtual void OnBunchCommandsEventReceived(BunchCommandsEventArgs args)
        {
            if (BunchCommandsEventReceived != null)
            {
                RaiseEventSynchronousMarshalled(
                    BunchCommandsEventReceived.GetInvocationList(),
                    new object[] { this, args });
            }
        }
        #endregion



    }
    #endregion

    #region "TransactionReceivedEventIsStoppableReader"

    /// <summary>
    /// Reports whether the client has stopped receiving transaction or photo recall events, based
    /// on the client's current filter specs.
    /// </summary>
    internal class TransactionReceivedEventIsStoppableReader : IStoppable
    {
        private AccessEventClientBase Client { get; set; }

        public TransactionReceivedEventIsStoppableReader(AccessEventClientBase client)
        {
            Client = client;
        }

        public bool IsStopped
        {
            get
            {
                // Example: with a transaction spec set and the photo recall spec null this returns
                // false; it returns true only once both are null. Hardware status and the
                // unfiltered subscriptions are not considered.
                return (Client.TransactionFilterSpec == null && Client.PhotoRecallFilterSpec == null);
            }
        }
    }
    #endregion
}
