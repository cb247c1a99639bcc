// The services-side types that the files of TelmeVan use: the URL and
// settings interfaces, the director that finds services URLs in the metadata, the availability
// states and events of a services client, and the helpers ServicesClientBase relies on.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Belikov.GenuineChannels.DotNetRemotingLayer;
using TelmeVan.Collections;
using TelmeVan.Orchestration;
using TelmeVan.Services.Meta;

namespace TelmeVan.Services
{
    public interface IServicesServerUrlReadOnly
    {
        String Prefix { get; }
        String Host { get; }
        Int32 Port { get; }
        String ToServicesServerUrlString();
    }

    /// <summary>
    /// Adds to the read-only server address the ability to build the URL of a named services on
    /// that same server.
    /// </summary>
    public interface IServicesServerUrl : IServicesServerUrlReadOnly
    {
        IServicesUrl CreateServicesUrl(String servicesName);
    }

    public interface IServicesUrlReadOnly : IServicesServerUrlReadOnly
    {
        String ServicesName { get; }
        String ServicesRemotingName { get; }
        String ToServicesUrlString();
    }

    /// <summary>
    /// Combines the read-only services URL with the server URL operations, so a full URL can also
    /// create URLs for sibling services on its server.
    /// </summary>
    public interface IServicesUrl : IServicesUrlReadOnly, IServicesServerUrl
    {
    }

    /// <summary>Where each services server of the system is found.</summary>
    public interface IServicesSettings
    {
        ServicesUrl AccessEventServicesUrl { get; }
        ServicesUrl AccessSystemManagementServicesUrl { get; }
        ServicesUrl CardPrintQueueServicesUrl { get; }
        ServicesUrl ImagingEventServicesUrl { get; }
        ServicesUrl TransactionHandlingServicesUrl { get; }
        ServicesUrl LicensingServicesUrl { get; }
        ServicesUrl TestServicesUrl { get; }
        ServicesUrl GetPanelServicesUrl(String host);
    }

    public interface IServicesDirector
    {
        IServicesMetaContext MetaContext { get; }
        List<ServicesUrl> GetServicesUrl(string servicesName);
        List<ServicesUrl> GetServicesUrl(string servicesName, string host);
    }

    /// <summary>Finds services URLs through the services metadata.</summary>
    public class ServicesDirector : IServicesDirector
    {
        /// <summary>
        /// Each member forwards to this provider without caching, so every result reflects the
        /// provider's state at the time of the call.
        /// </summary>
        private readonly ServicesMetaProvider _metaProvider;

        /// <summary>
        /// The provider is not checked here, so a null one fails only when a member is first used.
        /// </summary>
        public ServicesDirector(ServicesMetaProvider metaProvider)
        {
            _metaProvider = metaProvider;
        }

        public IServicesMetaContext MetaContext { get { return _metaProvider.MetaContext; } }

        public List<ServicesUrl> GetServicesUrl(string servicesName)
        {
            return _metaProvider.GetServicesUrl(servicesName);
        }

        public List<ServicesUrl> GetServicesUrl(string servicesName, string host)
        {
            return _metaProvider.GetServicesUrl(servicesName, host);
        }
    }

    public enum ServicesState
    {
        Unspecified,
        Starting,
        Started,
        Stopping,
        Stopped,
    }

    public enum ServicesAvailabilityState
    {
        Unspecified,
        Available,
        Disconnected,
        UnavailableMaintainingState,
    }

    public delegate void ServicesAvailabilityChangedHandler(ServicesAvailabilityChangedEventArgs args);

    public class ServicesAvailabilityChangedEventArgs : EventArgs
    {
        public ServicesAvailabilityChangedEventArgs(string servicesName, ServicesAvailabilityState oldState, ServicesAvailabilityState newState)
        {
            ServicesName = servicesName;
            OldState = oldState;
            NewState = newState;
        }

        public string ServicesName { get; private set; }
        public ServicesAvailabilityState OldState { get; private set; }
        public ServicesAvailabilityState NewState { get; private set; }

        /// <summary>
        /// True only on a change into Available: Disconnected to Available gives true, and
        /// Available to Available gives false.
        /// </summary>
        public bool IsChangeToAvailable
        {
            get { return NewState == ServicesAvailabilityState.Available && OldState != ServicesAvailabilityState.Available; }
        }

        /// <summary>True when neither the old nor the new state is Available.</summary>
        public bool IsChangeBetweenUnavailableStates
        {
            // Unspecified also counts as unavailable, so Unspecified to Disconnected gives true.
            get { return OldState != ServicesAvailabilityState.Available && NewState != ServicesAvailabilityState.Available; }
        }
    }

    /// <summary>The remote side of every services object: a connection test.</summary>
    public interface IIDServices
    {
        void TestConnection();
        void TestConnection_ClientConnecting(string clientMachineName);
    }

    /// <summary>Calls each delegate of a list in turn, through its target's ISynchronizeInvoke when asked.</summary>
    public class EventRaiser
    {
        /// <summary>
        /// Every delegate is run before anything is thrown, so one failing handler does not keep
        /// later handlers from running, and all failures arrive together.
        /// </summary>
        public void RaiseSynchronously(Delegate[] delegateList, object[] args, bool marshalled, IStoppable stoppable)
        {
            var failures = RaiseSynchronouslyNoThrow(delegateList, args, marshalled, stoppable);
            if (failures != null)
                throw failures;
        }

        /// <summary>Returns the exceptions the delegates threw, or null when none did.</summary>
        public ExceptionCollectionException RaiseSynchronouslyNoThrow(Delegate[] delegateList, object[] args, bool marshalled, IStoppable stoppable)
        {
            var errors = new List<Exception>();
            // The same args array is passed to each delegate, and a null list throws before any
            // handler runs.
            foreach (var d in delegateList)
            {
                // The stop check comes before each delegate, so handlers that already ran are not
                // undone, and the rest of the list is skipped.
                if (stoppable != null && stoppable.IsStopped)
                    break;
                try
                {
                    // A delegate is marshalled only when asked, when its target implements
                    // ISynchronizeInvoke, and when the call comes from another thread. A static
                    // method has no target, so it always runs directly.
                    var sync = d.Target as ISynchronizeInvoke;
                    if (marshalled && sync != null && sync.InvokeRequired)
                        sync.Invoke(d, args);
                    else
                        d.DynamicInvoke(args);
                }
                catch (Exception ex)
                {
                    // DynamicInvoke wraps a handler's exception in a TargetInvocationException, so
                    // the inner exception is recorded when there is one, keeping the handler's own
                    // error.
                    errors.Add(ex.InnerException ?? ex);
                }
            }
            // Null rather than an empty collection, so callers can test for failure with a null
            // check.
            return errors.Count == 0 ? null : new ExceptionCollectionException("Event handlers failed.", errors);
        }
    }

    /// <summary>
    /// Holds a services client only weakly, so that a client that registers for the global
    /// channel events can still be collected.
    /// </summary>
    public class PleaseLetMeGo
    {
        /// <summary>
        /// A weak reference keeps this listener, which lives in a static list, from keeping the
        /// client alive.
        /// </summary>
        private readonly WeakReference _client;

        public PleaseLetMeGo(ServicesClientBase client)
        {
            _client = new WeakReference(client);
        }

        public void Handle(object sender, GenuineEventArgs e)
        {
            // Target becomes null once the client has been collected, and the event is then
            // dropped. This wrapper stays in the list until RemoveListener is called.
            var client = _client.Target as ServicesClientBase;
            if (client != null)
                client.HandleGenuineChannelsGlobalEvent(sender, e);
        }
    }

    /// <summary>Hands the global channel events on to every services client alive.</summary>
    public static class ServicesClientGcGlobalEventManager
    {
        /// <summary>
        /// One list is shared by all threads and clients, so every access to it takes a lock on it.
        /// </summary>
        private static readonly List<PleaseLetMeGo> _listeners = new List<PleaseLetMeGo>();

        public static void AddListener(PleaseLetMeGo listener)
        {
            // Duplicates are allowed: a listener added twice is called twice, and each Remove
            // takes out one occurrence.
            lock (_listeners) _listeners.Add(listener);
        }

        public static void RemoveListener(PleaseLetMeGo listener)
        {
            lock (_listeners) _listeners.Remove(listener);
        }

        public static void OnGlobalEvent(object sender, GenuineEventArgs e)
        {
            PleaseLetMeGo[] listeners;
            // Handlers run on a snapshot, so they can add or remove listeners during dispatch
            // without disturbing the loop, and the lock is not held while they run.
            lock (_listeners) listeners = _listeners.ToArray();
            foreach (var listener in listeners)
                listener.Handle(sender, e);
        }
    }

    [Serializable]
    public class ServicesConnectionException : ServicesException
    {
        public ServicesConnectionException(string message) : base(message) { }
        public ServicesConnectionException(string message, Exception innerException) : base(message, innerException) { }
    }

    [Serializable]
    public class CouldNotCreateProxyException : ServicesException
    {
        /// <summary>
        /// The message is fixed and no inner exception is carried, so the cause must be reported
        /// separately if it is needed.
        /// </summary>
        public CouldNotCreateProxyException() : base("Could not create the services proxy.") { }
    }
}

namespace TelmeVan.Services.Meta
{
    public interface IServicesMetaContext
    {
        /// <summary>
        /// This is the one value of the metadata exposed here; it is reached through
        /// ServicesDirector.MetaContext.
        /// </summary>
        string DatabaseConnectionString { get; }
    }
}

namespace TelmeVan.Runtime.Remoting
{
    public interface IRemotingMetaProvider
    {
        List<RemotingChannelProperties> GetRemotingChannelProperties(string hostChannelReference, bool setPort, string channelNamePrefix);
    }

    public interface IRemotingDirector
    {
        void InitializeClientRemoting();
        void InitializeServerRemoting();
    }
}

namespace TelmeVan.Runtime.ConfigurationInfo.Remoting
{
    /// <summary>The channel kinds of the ServicesChannelType table.</summary>
    public enum ChannelType
    {
        tcp,
        gtcp,
    }
}
