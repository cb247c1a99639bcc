/*
 * Keeps a table of local consumers for access transaction events and another for photo recall
 * events, merges their filters into one composite filter per kind, and sends that composite to the
 * event service through the base class. Each subscribe or unsubscribe recomputes the composite,
 * stores it, raises the matching FilterSpecChanged event and then re-subscribes with it, in that
 * order. Compressed events from the service are decompressed on the calling thread and queued on
 * one of two worker queues. The worker threads then pick the consumers whose own filter matches
 * and call their handlers with no subscriber lock held.
 */
namespace TelmeVan.Access.Eventing
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data.SqlClient;
    using TelmeVan.Access.Common;
    using TelmeVan.Access.Common.ReplyClasses;
    using TelmeVan.Access.Common.ReplyClasses.TransTypes;
    using TelmeVan.Access.Common.Services;
    using TelmeVan.Access.Eventing.PhotoRecall;
    using TelmeVan.Access.Eventing.Transactions;
    using TelmeVan.Access.Services;
    using TelmeVan.Collections;
    using TelmeVan.Extensions;
    using TelmeVan.Services;
    using AppContext = TelmeVan.AppContext;

    /// <summary>
    /// Holds one composite subscription per event kind on the service and fans each incoming event
    /// out to the local consumers whose filters match.
    /// </summary>
    public class AccessEventSelfPacedClient : AccessEventClientBase, IAccessEventClient
    {
        /// <summary>
        /// Compared with AccessTransactionFilterFields.TransactionID in GetInvocationList; a
        /// transaction carrying this ID is offered to every consumer without checking its filter,
        /// though the special-case rule still applies.
        /// </summary>
        private const long INVALID_TRANSACTION_ID = -1L;
        private SqlConnection _sqlConnect;
        /// <summary>
        /// Separates the arrival of photo recall events from their delivery: HandleEvent enqueues
        /// each event, and the worker runs HandlePhotoRecallEvent for it.
        /// </summary>
        private readonly WorkerThreadWithQueue<AccessPhotoRecallEvent> _queuePhotoRecallEvents;
        /// <summary>
        /// Same split for transactions: HandleEvent enqueues the decompressed transaction, and the
        /// worker runs HandleTransactionEvent for it.
        /// </summary>
        private readonly WorkerThreadWithQueue<SCPReplyTransaction> _transactionMessagesHandler;
        /// <summary>
        /// Guards every read and write of _photoRecallSubscribers; transaction subscribers lock
        /// their own dictionary instead, so the two tables never block each other.
        /// </summary>
        private readonly object _objPhotoRecallSubscriberLock;

        /// <summary>
        /// One entry per consumer. Subscribing again replaces that consumer's filter and keeps its
        /// handler. These reads and writes lock the dictionary itself.
        /// </summary>
        private readonly Dictionary<IAccessTransactionConsumer, SpecAndHandler<AccessTransactionSubscriptionFilterSpec, AccessTransactionHandler>> _transactionSubscribers;

        /// <summary>
        /// One entry per photo recall consumer, guarded by _objPhotoRecallSubscriberLock; a stored
        /// spec can be changed in place by UpdatePhotoRecallCompositeFilterSpec when another
        /// consumer subscribes.
        /// </summary>
        private readonly Dictionary<IAccessPhotoRecallConsumer, SpecAndHandler<AccessPhotoRecallSubscriptionFilterSpec, AccessPhotoRecallHandler>> _photoRecallSubscribers;

        /// <summary>
        /// Uses the access event services URL from application settings.
        /// </summary>
        public AccessEventSelfPacedClient()
            : this(AppContext.One.Settings.AccessEventServicesUrl)
        {
        }

        /// <summary>
        /// Creates both subscriber tables and both worker queues.
        /// </summary>
        public AccessEventSelfPacedClient(ServicesUrl url)
            : base(url)
        {
            _transactionSubscribers = new Dictionary<IAccessTransactionConsumer, SpecAndHandler<AccessTransactionSubscriptionFilterSpec, AccessTransactionHandler>>();
            // The third argument forwards any exception it receives to the application exception
            // handler.
            _queuePhotoRecallEvents = new WorkerThreadWithQueue<AccessPhotoRecallEvent>("Photo Recall Event", HandlePhotoRecallEvent, (e) => AppContext.One.ExHandler.Handle(e));
            _transactionMessagesHandler = new WorkerThreadWithQueue<SCPReplyTransaction>("Transaction Event", HandleTransactionEvent, (e) => AppContext.One.ExHandler.Handle(e));
            _photoRecallSubscribers = new Dictionary<IAccessPhotoRecallConsumer, SpecAndHandler<AccessPhotoRecallSubscriptionFilterSpec, AccessPhotoRecallHandler>>();
            _sqlConnect = new SqlConnection(AppContext.One.Settings.SystemDBConnStr);
            _objPhotoRecallSubscriberLock = new Object();
        }

        /// <summary>
        /// Raised after every recomputation of the transaction composite, with the new composite,
        /// which is null once no consumers remain.
        /// </summary>
        public event AccessTransactionSubscriptionFilterSpecChangedHandler TransactionFilterSpecChanged;

        /// <summary>
        /// Raised after every recomputation of the photo recall composite; the spec is null when no
        /// consumers remain.
        /// </summary>
        public event AccessPhotoRecallSubscriptionFilterSpecChangedHandler PhotoRecallFilterSpecChanged;

        public AccessTransactionSubscriptionFilterSpec TransactionCompositeFilterSpec
        {
            // Reads back the composite stored in the base class by SetTransactionFilterSpec.
            get { return this.TransactionFilterSpec; }
        }

        public AccessPhotoRecallSubscriptionFilterSpec PhotoRecallCompositeFilterSpec
        {
            get { return this.PhotoRecallFilterSpec; }
        }

        /// <summary>
        /// Adds the consumer or replaces its filter, then rebuilds and re-sends the composite. A
        /// null consumer is ignored entirely, a null spec unsubscribes the consumer, and the
        /// handler bound on first subscription is kept on later calls.
        /// </summary>
        [Localizable(false)]
        public void SubscribeToTransactionEvents(IAccessTransactionSubscriptionFilterSpec ispec, IAccessTransactionConsumer consumer)
        {
            if (consumer != null)
            {
                if (ispec != null)
                {
                    AccessTransactionSubscriptionFilterSpec spec = ispec as AccessTransactionSubscriptionFilterSpec;
                    // Only the concrete spec type can be stored and combined, so any other
                    // implementation of the interface is rejected with a plain Exception before
                    // the table is touched.
                    if (spec == null)
                    {
                        throw new Exception("ispec must be an instance of AccessTransactionSubscriptionFilterSpec (interface is short term hack only).");
                    }
                    lock (_transactionSubscribers)
                    {
                        if (_transactionSubscribers.ContainsKey(consumer))
                        {
                            _transactionSubscribers[consumer].FilterSpec = spec;
                        }
                        else
                        {
                            _transactionSubscribers.Add(consumer, new SpecAndHandler<AccessTransactionSubscriptionFilterSpec, AccessTransactionHandler>(spec, new AccessTransactionHandler(consumer.HandleTransaction)));
                        }
                    }
                }
                else
                {
                    // When the consumer was present, this call already rebuilds and re-sends the
                    // composite; the two lines after the else run that work again.
                    this.UnsubscribeToTransactionEvents(consumer);
                }

                // The composite must be stored before it is read back through
                // TransactionCompositeFilterSpec and sent to the service.
                this.UpdateTransactionCompositeFilterSpec();
                this.SubscribeToTransactionEvents(this.TransactionCompositeFilterSpec);
            }
        }

        /// <summary>
        /// Removes the consumer under the dictionary lock and, only if it was present, rebuilds and
        /// re-sends the composite; removing an unknown consumer, or removing one twice, does
        /// nothing.
        /// </summary>
        public void UnsubscribeToTransactionEvents(IAccessTransactionConsumer consumer)
        {
            bool isRemoved;
            lock (_transactionSubscribers)
            {
                isRemoved = _transactionSubscribers.Remove(consumer);
            }
            if (isRemoved)
            {
                this.UpdateTransactionCompositeFilterSpec();
                this.SubscribeToTransactionEvents(this.TransactionCompositeFilterSpec);
            }
        }

        /// <summary>
        /// Forwards the filter fields to the services object returned by
        /// GetAssertedServices("Notify").
        /// </summary>
        public void NotifyTransactionEvent(AccessTransactionFilterFields fields)
        {
            GetAssertedServices("Notify").NotifyTransactionEvent(fields);
        }

        /// <summary>
        /// Decompression runs on the caller's thread, and only the inner transaction is queued for
        /// HandleTransactionEvent. Failures are traced and passed to the exception handler instead
        /// of reaching the caller.
        /// </summary>
        [Localizable(false)]
        public override void HandleEvent(AccessTransactionCompressedEvent e)
        {
            try
            {
                _transactionMessagesHandler.Add(e.DecompressTransactionEvent().Transaction);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// Follows the transaction pattern: decompress here, queue the whole event for
        /// HandlePhotoRecallEvent, and trace and hand off any failure.
        /// </summary>
        [Localizable(false)]
        public override void HandleEvent(AccessPhotoRecallCompressedEvent e)
        {
            try
            {
                AccessPhotoRecallEvent evt = e.DecompressPhotoRecallEvent();
                _queuePhotoRecallEvents.Add(evt);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
            }
        }

        /// <summary>
        /// Uses the same add-or-replace logic as for transactions, but the new spec is passed to
        /// UpdatePhotoRecallCompositeFilterSpec, which can write its static ID entries into other
        /// consumers' specs. A null spec unsubscribes the consumer and a null consumer is ignored.
        /// </summary>
        public void SubscribeToPhotoRecallEvents(AccessPhotoRecallSubscriptionFilterSpec spec, IAccessPhotoRecallConsumer consumer)
        {
            if (consumer != null)
            {
                if (spec != null)
                {
                    lock (_objPhotoRecallSubscriberLock)
                    {
                        if (_photoRecallSubscribers.ContainsKey(consumer))
                        {
                            _photoRecallSubscribers[consumer].FilterSpec = spec;
                        }
                        else
                        {
                            _photoRecallSubscribers.Add(consumer, new SpecAndHandler<AccessPhotoRecallSubscriptionFilterSpec, AccessPhotoRecallHandler>(spec, new AccessPhotoRecallHandler(consumer.HandlePhotoRecallUpdate)));
                        }
                    }
                }
                else
                {
                    UnsubscribeToPhotoRecallEvents(consumer);
                }

                // spec is null here when the consumer was just unsubscribed, which selects the
                // plain union branch of the update.
                this.UpdatePhotoRecallCompositeFilterSpec(spec);
                this.SubscribeToPhotoRecallEvents(this.PhotoRecallCompositeFilterSpec);
            }
        }

        /// <summary>
        /// Removes the consumer if present, then rebuilds the composite with no new spec, so no
        /// stored spec is rewritten; an absent consumer causes no update.
        /// </summary>
        public void UnsubscribeToPhotoRecallEvents(IAccessPhotoRecallConsumer consumer)
        {
            bool isUpdateRequired = false;

            lock (_objPhotoRecallSubscriberLock)
            {
                if (_photoRecallSubscribers.ContainsKey(consumer))
                {
                    _photoRecallSubscribers.Remove(consumer);
                    isUpdateRequired = true;
                }
            }

            if (isUpdateRequired)
            {
                this.UpdatePhotoRecallCompositeFilterSpec(null);
                this.SubscribeToPhotoRecallEvents(this.PhotoRecallCompositeFilterSpec);
            }
        }

        /// <summary>
        /// Runs on the transaction worker thread. While no consumer is subscribed the composite is
        /// null and the transaction is dropped.
        /// </summary>
        private void HandleTransactionEvent(SCPReplyTransaction transaction)
        {
            if (this.TransactionCompositeFilterSpec != null)
            {
                // Convert.ToInt16 throws OverflowException if the transaction type value lies
                // outside the Int16 range.
                var fields = new AccessTransactionFilterFields(transaction, transaction.SiteId, transaction.ChannelId,
                                                               transaction.PanelNumber, Convert.ToInt16(transaction.TransType),
                                                               transaction.NamespaceId, transaction.SourceNum, transaction.SourceDatabaseId);

                bool isSpecialCase = IsTransactionConsideredSpecialCase(transaction);

                // The transaction itself is the single argument given to each selected handler.
                RaiseEventSynchronousMarshalledWtf(GetInvocationList(fields, isSpecialCase), new object[] { transaction }, this.IsStoppableReader);
            }
        }

        /// <summary>
        /// Only door change-of-state transactions can be special: such a transaction counts as
        /// special when IsTransactionIndicatingChange reports no change in point or door status.
        /// Every other type returns false.
        /// </summary>
        private static bool IsTransactionConsideredSpecialCase(SCPReplyTransaction transaction)
        {
            var isSpecialCase = false;
            if (transaction.TransType == MercurySCPTransType.tranTypeCoSDoor)
            {
                TypeCoSDoor transactionDoor = (TypeCoSDoor)transaction;

                //Events that indicate an actual change to the door will not be considered special events -- see the comments in RMC-4891.
                var isTransactionWithChange = TypeCoSDoor.IsTransactionIndicatingChange(transactionDoor.PanelNumber, transactionDoor.SourceNum, (int)transactionDoor.CurrentPointStatus,
                                                                                          (int)transactionDoor.PreviousPointStatus, (int)transactionDoor.CurrentDoorStatus, (int)transactionDoor.PreviousDoorStatus);

                if (isTransactionWithChange)
                {
                    isSpecialCase = false; //Do not ignore these events.
                }
                else
                {
                    isSpecialCase = true; //Ignore these events.
                }
            }
            return isSpecialCase;
        }

        /// <summary>
        /// Runs on the photo recall worker thread. Keys are copied under the lock and each entry is
        /// looked up again under the lock, so a consumer removed in the meantime is skipped and
        /// handlers run with no lock held.
        /// </summary>
        private void HandlePhotoRecallEvent(AccessPhotoRecallEvent e)
        {
            List<IAccessPhotoRecallConsumer> allSubscribers = new List<IAccessPhotoRecallConsumer>();
            lock (_objPhotoRecallSubscriberLock)
            {
                allSubscribers.AddRange(_photoRecallSubscribers.Keys);
            }

            foreach (IAccessPhotoRecallConsumer subscriber in allSubscribers)
            {
                SpecAndHandler<AccessPhotoRecallSubscriptionFilterSpec, AccessPhotoRecallHandler> subscriberHandlerAndSpec = null;
                lock (_objPhotoRecallSubscriberLock)
                {
                    if (_photoRecallSubscribers.ContainsKey(subscriber))
                    {
                        subscriberHandlerAndSpec = _photoRecallSubscribers[subscriber];
                    }
                }

                if (subscriberHandlerAndSpec != null)
                {
                    // A Both subscriber gets matches from the GUID maps first, then from the ID
                    // maps, so one event can reach the same handler more than once.
                    if (subscriberHandlerAndSpec.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Both || subscriberHandlerAndSpec.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Dynamic)
                    {
                        RaisePhotoRecallEvents(subscriberHandlerAndSpec.Handler, subscriberHandlerAndSpec.FilterSpec.MapGuidToTransactionFilterSpec, e.MapGuidToJsonTransactions, e.MapGuidToJsonImagePaths);
                    }

                    if (subscriberHandlerAndSpec.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Both || subscriberHandlerAndSpec.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Static)
                    {
                        RaisePhotoRecallEvents(subscriberHandlerAndSpec.Handler, subscriberHandlerAndSpec.FilterSpec.MapIdToTransactionFilterSpec, e.MapIdToJsonTransactions, e.MapIdToJsonImagePaths);
                    }
                }
            }
        }

        /// <summary>
        /// For each subscriber key found in the event's transaction map, the single handler gets
        /// that key's transaction JSON and image path as two arguments. The image path map must
        /// hold every key of the transaction map, or its indexer throws KeyNotFoundException.
        /// </summary>
        private void RaisePhotoRecallEvents<T>(Delegate handler, Dictionary<T, AccessTransactionSubscriptionFilterSpec> mapSubscribers, Dictionary<T, string> mapJsonTransactions, Dictionary<T, string> mapJsonImagePaths)
        {
            // Every key of the subscriber's map is checked against the event. If the map is
            // empty, nothing is raised.
            var itr = mapSubscribers.GetEnumerator();
            while (itr.MoveNext())
            {
                var kvp = (itr.Current);
                T key = kvp.Key;

                if (mapJsonTransactions.ContainsKey(key))
                {
                    var evt_transaction = mapJsonTransactions[key];
                    var evt_photoPath = mapJsonImagePaths[key];
                    RaiseEventSynchronousMarshalled(new Delegate[] { handler }, new object[] { evt_transaction, evt_photoPath }, this.IsStoppableReader);
                }
            }
        }

        #region Composite Event (Aggregate Event) Subscription Specifications
        /// <summary>
        /// Sends the composite to the service through the base class; a null composite is passed on
        /// as is.
        /// </summary>
        private void SubscribeToTransactionEvents(AccessTransactionSubscriptionFilterSpec compositeSpec)
        {
            SubscribeToTransactionEvents_Protected(compositeSpec);
        }

        private void SubscribeToPhotoRecallEvents(AccessPhotoRecallSubscriptionFilterSpec compositeSpec)
        {
            SubscribeToPhotoRecallEvents_Protected(compositeSpec);
        }

        /// <summary>
        /// Copies the specs under the lock and combines them outside it. With no subscribers the
        /// composite is null; with three consumers Combine receives three specs and returns one.
        /// </summary>
        private void UpdateTransactionCompositeFilterSpec()
        {
            AccessTransactionSubscriptionFilterSpec compositeSpec = null;
            List<AccessTransactionSubscriptionFilterSpec> allSpecs = new List<AccessTransactionSubscriptionFilterSpec>();
            lock (_transactionSubscribers)
            {
                if (_transactionSubscribers.Count > 0)
                {
                    foreach (SpecAndHandler<AccessTransactionSubscriptionFilterSpec, AccessTransactionHandler> sah in _transactionSubscribers.Values)
                    {
                        allSpecs.Add(sah.FilterSpec);
                    }
                }
            }

            if (allSpecs.Count > 0)
            {
                compositeSpec = AccessTransactionSubscriptionFilterSpec.Combine(allSpecs.ToArray());
            }

            SetTransactionCompositeFilterSpec(compositeSpec);
        }

        /// <summary>
        /// Builds the photo recall composite as a union of each consumer's GUID and ID maps,
        /// counting only the maps its SpecificationType enables. For a repeated key the first
        /// consumer in dictionary order wins, except in the newSpec branch below. The result is
        /// null when no consumers exist.
        /// </summary>
        private void UpdatePhotoRecallCompositeFilterSpec(AccessPhotoRecallSubscriptionFilterSpec newSpec)
        {
            AccessPhotoRecallSubscriptionFilterSpec compositeSpec = null;
            lock (_objPhotoRecallSubscriberLock)
            {
                if (_photoRecallSubscribers.Count > 0)
                {
                    // With no new spec this is a plain union, and every stored spec is left
                    // untouched.
                    if (newSpec == null)
                    {
                        compositeSpec = new AccessPhotoRecallSubscriptionFilterSpec();

                        foreach (SpecAndHandler<AccessPhotoRecallSubscriptionFilterSpec, AccessPhotoRecallHandler> sah in _photoRecallSubscribers.Values)
                        {
                            if (sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Both || sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Dynamic)
                            {
                                if (sah.FilterSpec.MapGuidToTransactionFilterSpec.Count > 0)
                                {
                                    foreach (var kvp in sah.FilterSpec.MapGuidToTransactionFilterSpec)
                                    {
                                        if (!compositeSpec.MapGuidToTransactionFilterSpec.ContainsKey(kvp.Key))
                                        {
                                            compositeSpec.MapGuidToTransactionFilterSpec.Add(kvp.Key, kvp.Value);
                                        }
                                    }
                                }
                            }

                            if (sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Both || sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Static)
                            {
                                if (sah.FilterSpec.MapIdToTransactionFilterSpec.Count > 0)
                                {
                                    foreach (var kvp in sah.FilterSpec.MapIdToTransactionFilterSpec)
                                    {
                                        if (!compositeSpec.MapIdToTransactionFilterSpec.ContainsKey(kvp.Key))
                                        {
                                            compositeSpec.MapIdToTransactionFilterSpec.Add(kvp.Key, kvp.Value);
                                        }
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        compositeSpec = new AccessPhotoRecallSubscriptionFilterSpec();

                        foreach (SpecAndHandler<AccessPhotoRecallSubscriptionFilterSpec, AccessPhotoRecallHandler> sah in _photoRecallSubscribers.Values)
                        {
                            if (sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Both || sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Dynamic)
                            {
                                if (sah.FilterSpec.MapGuidToTransactionFilterSpec.Count > 0)
                                {
                                    foreach (var kvp in sah.FilterSpec.MapGuidToTransactionFilterSpec)
                                    {
                                        if (!compositeSpec.MapGuidToTransactionFilterSpec.ContainsKey(kvp.Key))
                                        {
                                            compositeSpec.MapGuidToTransactionFilterSpec.Add(kvp.Key, kvp.Value);
                                        }
                                    }
                                }
                            }

                            // newSpec's ID keys, rebuilt for each consumer, decide which repeated
                            // IDs take newSpec's filter.
                            var copyOfNewSpec = new List<short>();
                            copyOfNewSpec.AddRange(newSpec.MapIdToTransactionFilterSpec.Keys);
                            if (sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Both || sah.FilterSpec.SpecificationType == PhotoRecallFilterSpecType.Static)
                            {
                                if (sah.FilterSpec.MapIdToTransactionFilterSpec.Count > 0)
                                {
                                    var copyOfIdToTransactionFilterSpecs = new List<short>();
                                    foreach (var kvp in sah.FilterSpec.MapIdToTransactionFilterSpec)
                                    {
                                        if (!compositeSpec.MapIdToTransactionFilterSpec.ContainsKey(kvp.Key))
                                        {
                                            compositeSpec.MapIdToTransactionFilterSpec.Add(kvp.Key, kvp.Value);
                                        }
                                        else if(copyOfNewSpec.Contains(kvp.Key))
                                        {
                                            // An ID already taken from an earlier consumer that
                                            // newSpec also lists gets newSpec's filter. Example: A
                                            // has ID 5 with filter fa, B has 5 with fb, newSpec
                                            // has 5 with fn; A adds 5→fa, then at B the composite
                                            // entry becomes fn and B's own map gets fn as well.
                                            compositeSpec.MapIdToTransactionFilterSpec[kvp.Key] = newSpec.MapIdToTransactionFilterSpec[kvp.Key];
                                            copyOfIdToTransactionFilterSpecs.Add(kvp.Key);
                                        }
                                    }

                                    // The consumer's own map is rewritten only after the loop,
                                    // because changing a Dictionary while enumerating it can make
                                    // the enumerator throw.
                                    foreach (var idToCopy in copyOfIdToTransactionFilterSpecs)
                                    {
                                        sah.FilterSpec.MapIdToTransactionFilterSpec[idToCopy] = newSpec.MapIdToTransactionFilterSpec[idToCopy];
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // The type follows which maps ended up non-empty; if both are empty, the type keeps
            // the constructor's value.
            if (compositeSpec != null)
            {
                if (compositeSpec.MapGuidToTransactionFilterSpec.Count > 0 && compositeSpec.MapIdToTransactionFilterSpec.Count > 0)
                {
                    compositeSpec.SpecificationType = PhotoRecallFilterSpecType.Both;
                }
                else if (compositeSpec.MapGuidToTransactionFilterSpec.Count > 0)
                {
                    compositeSpec.SpecificationType = PhotoRecallFilterSpecType.Dynamic;
                }
                else if (compositeSpec.MapIdToTransactionFilterSpec.Count > 0)
                {
                    compositeSpec.SpecificationType = PhotoRecallFilterSpecType.Static;
                }
            }

            // Stores the composite and raises PhotoRecallFilterSpecChanged; the caller then sends
            // it to the service.
            SetPhotoRecallCompositeFilterSpec(compositeSpec);
        }

        /// <summary>
        /// The base-class filter is set first, so the change event carries the new composite read
        /// back through TransactionCompositeFilterSpec.
        /// </summary>
        private void SetTransactionCompositeFilterSpec(AccessTransactionSubscriptionFilterSpec spec)
        {
            SetTransactionFilterSpec(spec);
            OnTransactionFilterSpecChanged(this.TransactionCompositeFilterSpec);
        }

        private void SetPhotoRecallCompositeFilterSpec(AccessPhotoRecallSubscriptionFilterSpec spec)
        {
            SetPhotoRecallFilterSpec(spec);
            OnPhotoRecallFilterSpecChanged(this.PhotoRecallCompositeFilterSpec);
        }
        #endregion Composite Event (Aggregate Event) Subscription Specifications

        /// <summary>
        /// Collects the handlers of matching consumers into an array under the lock. If anything
        /// throws, the exception is traced and rethrown only when the application handler returns
        /// true; otherwise null is returned.
        /// </summary>
        [Localizable(false)]
        private Delegate[] GetInvocationList(AccessTransactionFilterFields fields, bool isSpecialCase)
        {
            Delegate[] results = null;
            try
            {
                var _consumers = new List<Delegate>();
                lock (_transactionSubscribers)
                {
                    foreach (SpecAndHandler<AccessTransactionSubscriptionFilterSpec, AccessTransactionHandler> sah in _transactionSubscribers.Values)
                    {
                        // continue if we are not interested in this transaction
                        if (fields.TransactionID != INVALID_TRANSACTION_ID)
                            if (!sah.FilterSpec.Matches(fields))
                                continue;
                        
                        //Skip consumers who do not want to have special cases of the transaction sent to them.
                        if (isSpecialCase && isSpecialCase == ((IAccessTransactionConsumer)(sah.Handler.Target)).IgnoreSpecialCases)
                        {
                            continue;
                        }
                        
                        // A consumer gets here when its filter matches (or the ID is the sentinel)
                        // and it is not ignoring a special-case transaction. Handler.Target is
                        // that consumer, because each handler was built from
                        // consumer.HandleTransaction.
                        _consumers.Add(sah.Handler);
                    }
                }

                results = _consumers.ToArray();
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }

            return results;
        }

        /// <summary>
        /// Invokes the subscribers directly on the calling thread, which is the thread that
        /// subscribed or unsubscribed.
        /// </summary>
        protected virtual void OnTransactionFilterSpecChanged(AccessTransactionSubscriptionFilterSpec spec)
        {
            if (this.TransactionFilterSpecChanged != null)
            {
                this.TransactionFilterSpecChanged(spec);
            }
        }

        protected virtual void OnPhotoRecallFilterSpecChanged(AccessPhotoRecallSubscriptionFilterSpec spec)
        {
            if (this.PhotoRecallFilterSpecChanged != null)
            {
                this.PhotoRecallFilterSpecChanged(spec);
            }
        }

        #region Declaration Class SpecAndHandler
        /// <summary>
        /// Pairs one consumer's filter with its bound handler. FilterSpec is settable so that
        /// subscribing again replaces the filter in place; Handler is set once by the constructor.
        /// </summary>
        private class SpecAndHandler<S, H>
        {
            public S FilterSpec { get; set; }
            public H Handler { get; private set; }
            public SpecAndHandler(S spec, H handler)
            {
                this.FilterSpec = spec;
                this.Handler = handler;
            }
        }
        #endregion

        #region Explicit IAccessEventClient Members

        /// <summary>
        /// These explicit interface members forward to the base class's members of the same name.
        /// </summary>
        event EventHandler IAccessEventClient.ServicesBecameAvailable
        {
            add
            {
                this.ServicesBecameAvailable += value;
            }
            remove
            {
                this.ServicesBecameAvailable -= value;
            }
        }

        event EventHandler IAccessEventClient.ServicesBecameUnavailable
        {
            add
            {
                this.ServicesBecameUnavailable += value;
            }
            remove
            {
                this.ServicesBecameUnavailable -= value;
            }
        }
        
        bool IAccessEventClient.IsConnectRequired
        {
            get { return this.IsConnectRequired; }
        }

        bool IAccessEventClient.IsAvailable
        {
            get { return this.IsAvailable; }
        }

        void IAccessEventClient.Connect()
        {
            this.Connect();
        }

        bool IAccessEventClient.Connect(bool throwOnError)
        {
            return this.Connect(throwOnError);
        }

        void IAccessEventClient.Disconnect()
        {
            this.Disconnect();
        }
        
        bool IAccessEventClient.Disconnect(bool throwOnError)
        {
            return this.Disconnect(throwOnError);
        }

        void IAccessEventClient.TestConnectivity()
        {
            this.TestConnectivity();
        }
        
        bool IAccessEventClient.TestConnectivity(bool throwOnError)
        {
            return this.TestConnectivity(throwOnError);
        }
        
        #endregion
    }
}
