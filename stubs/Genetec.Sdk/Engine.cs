// Stand-in for the Security Center Platform SDK (Genetec.Sdk.dll), which no registry serves.
// Security Center is a server that commands other machines: this is a plain stand-in. The
// directory it connects to is SecurityCenter (this folder), holding the accounts, entities and
// door activities that a test or try puts in; the engine answers its queries from them and
// raises its entity and event events when they change. Only the members the plug-in calls.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Genetec.Sdk.Entities;
using Genetec.Sdk.Events;
using Genetec.Sdk.Queries;
using Genetec.Sdk.Workflows;

namespace Genetec.Sdk
{
    /// <summary>
    /// Imitates the client engine against the in-process directory SecurityCenter. LogOn asks
    /// SecurityCenter.CheckLogOn and raises the status and outcome events on the calling thread. On
    /// success it attaches the engine, so the directory can call OnEntities and OnEvent, which pass
    /// handler exceptions to UnhandledException. BeginLogOn runs the same LogOn on a thread pool
    /// thread. Entity lookups, creation and ExecuteTransactionAsync throw SdkException until logged
    /// on, while CommitEventTransaction returns false instead. Events built by ActionManager are
    /// handed to SecurityCenter.RaiseEvent only when a transaction holding them is committed.
    /// </summary>
    public enum EntityType { None, AccessPoint, AccessRule, Area, Cardholder, CardholderGroup, Credential, Door, Schedule, Unit, Visitor, UserGroup, Reader, Zone, SystemConfiguration }

    public enum ReportType { EntityConfiguration, DoorActivities }

    public enum EventType
    {
        None, CardAccessGranted, CardholderAccessGranted, CustomEvent, PersonUsedCredential,
        ZoneOccupancy, ZoneOccupancyUpdate, ZoneOccupancyAdditionChange, ZoneOccupancyModification, ZoneOccupancyModificationChange
    }

    public enum ReportError { None, PartialResult, NotConnected, Failed }
    public enum ErrorSeverity { None, Warning, Error }
    public enum ConnectionFailure { None, InvalidCredential, ServerUnreachable, AlreadyConnected }
    public enum LogonStatus { LoggedOff, LoggingOn, LoggedOn }
    public enum AccessPointType { None, Door, Elevator, Area }
    public enum AccessPointSide { None, West, East, Front, Back }
    public enum ActivationType { None, Date, DateTime, FirstUse }
    public enum ExpirationType { Never, Date, DateTime, WhenNotUsed }
    public enum CardholderState { Active, Inactive, Expired }
    public enum CredentialState { Active, Inactive, Lost, Stolen, Expired }
    public enum OfflinePeriodType { Never, Always }

    public class SdkException : Exception
    {
        public SdkException(string message) : base(message) { }
    }

    public class QueryCompletedEventArgs : EventArgs
    {
        public bool Success { get; set; }
        public System.Data.DataTable Data { get; set; }
        public ReportError Error { get; set; }
        public ErrorSeverity ErrorSeverity { get; set; }
        public bool TimedOut { get; set; }
    }

    public class LoggedOnEventArgs : EventArgs { public string ServerName { get; set; } }
    public class LoggedOffEventArgs : EventArgs { }
    public class LogonStatusChangedEventArgs : EventArgs { public LogonStatus Status { get; set; } }

    public class LogonFailedEventArgs : EventArgs
    {
        public ConnectionFailure FailureCode { get; set; }
        public SdkException SdkException { get; set; }
        public string FormattedErrorMessage { get; set; }
        public string ServerName { get; set; }
    }

    public class EntityUpdateInfo
    {
        public EntityUpdateInfo(Guid guid, EntityType type) { EntityGuid = guid; EntityType = type; }
        public Guid EntityGuid { get; }
        public EntityType EntityType { get; }
    }

    public class EntitiesEventArgs : EventArgs
    {
        public EntitiesEventArgs(IList<EntityUpdateInfo> entities) { Entities = new ReadOnlyCollection<EntityUpdateInfo>(entities); }
        public ReadOnlyCollection<EntityUpdateInfo> Entities { get; }
    }
    public class EntitiesAddedEventArgs : EntitiesEventArgs { public EntitiesAddedEventArgs(IList<EntityUpdateInfo> e) : base(e) { } }
    public class EntitiesRemovedEventArgs : EntitiesEventArgs { public EntitiesRemovedEventArgs(IList<EntityUpdateInfo> e) : base(e) { } }
    public class EntitiesInvalidatedEventArgs : EntitiesEventArgs { public EntitiesInvalidatedEventArgs(IList<EntityUpdateInfo> e) : base(e) { } }

    public class EventReceivedEventArgs : EventArgs
    {
        public EventType EventType { get; set; }
        public Event Event { get; set; }
        public Guid SourceGuid { get; set; }
    }

    /// <summary>The client's connection to the directory (SecurityCenter).</summary>
    public class Engine
    {
        public event EventHandler<LoggedOnEventArgs> LoggedOn;
        public event EventHandler<LoggedOffEventArgs> LoggedOff;
        public event EventHandler<LogonFailedEventArgs> LogonFailed;
        public event EventHandler<LogonStatusChangedEventArgs> LogonStatusChanged;
        public event UnhandledExceptionEventHandler UnhandledException;
        public event EventHandler<EntitiesAddedEventArgs> EntitiesAdded;
        public event EventHandler<EntitiesRemovedEventArgs> EntitiesRemoved;
        public event EventHandler<EntitiesInvalidatedEventArgs> EntitiesInvalidated;
        public event EventHandler<EventReceivedEventArgs> EventReceived;

        public Engine()
        {
            ReportManager = new ReportManager(this);
            ActionManager = new ActionManager();
            TransactionManager = new TransactionManager(this);
        }

        public bool IsConnected { get; private set; }
        public int ConnectionRetry { get; set; }
        public string ClientCertificate { get; set; }
        public ReportManager ReportManager { get; }
        public ActionManager ActionManager { get; }
        public TransactionManager TransactionManager { get; }

        /// <summary>Logs on to the directory; the outcome is raised as LoggedOn or LogonFailed.</summary>
        public void LogOn(string server, string username, string password)
        {
            LogonStatusChanged?.Invoke(this, new LogonStatusChangedEventArgs { Status = LogonStatus.LoggingOn });
            ConnectionFailure failure = SecurityCenter.CheckLogOn(server, username, password);
            if (failure != ConnectionFailure.None)
            {
                LogonStatusChanged?.Invoke(this, new LogonStatusChangedEventArgs { Status = LogonStatus.LoggedOff });
                LogonFailed?.Invoke(this, new LogonFailedEventArgs
                {
                    FailureCode = failure,
                    ServerName = server ?? "",
                    SdkException = new SdkException("Logon to " + server + " failed: " + failure),
                    FormattedErrorMessage = failure.ToString()
                });
                return;
            }
            IsConnected = true;
            SecurityCenter.Attach(this);
            LogonStatusChanged?.Invoke(this, new LogonStatusChangedEventArgs { Status = LogonStatus.LoggedOn });
            LoggedOn?.Invoke(this, new LoggedOnEventArgs { ServerName = server });
        }

        public void BeginLogOn(string server, string username, string password)
        {
            ThreadPool.QueueUserWorkItem(_ => LogOn(server, username, password));
        }

        public void LogOff()
        {
            if (!IsConnected) return;
            IsConnected = false;
            SecurityCenter.Detach(this);
            LogonStatusChanged?.Invoke(this, new LogonStatusChangedEventArgs { Status = LogonStatus.LoggedOff });
            LoggedOff?.Invoke(this, new LoggedOffEventArgs());
        }

        internal void CheckConnected()
        {
            if (!IsConnected) throw new SdkException("The engine is not logged on");
        }

        public Entity GetEntity(Guid guid)
        {
            CheckConnected();
            return SecurityCenter.Find(guid);
        }

        public EntityType GetEntityType(Guid guid)
        {
            Entity e = GetEntity(guid);
            if (e == null) throw new SdkException("Unknown entity " + guid);
            return e.EntityType;
        }

        public Entity CreateEntity(string name, EntityType type)
        {
            CheckConnected();
            Entity e = Entity.Create(type);
            e.Name = name;
            SecurityCenter.Add(e);
            return e;
        }

        internal void OnEntities(bool added, bool removed, IList<EntityUpdateInfo> lst)
        {
            try
            {
                if (added) EntitiesAdded?.Invoke(this, new EntitiesAddedEventArgs(lst));
                else if (removed) EntitiesRemoved?.Invoke(this, new EntitiesRemovedEventArgs(lst));
                else EntitiesInvalidated?.Invoke(this, new EntitiesInvalidatedEventArgs(lst));
            }
            catch (Exception ex) { UnhandledException?.Invoke(this, new UnhandledExceptionEventArgs(ex, false)); }
        }

        internal void OnEvent(Event ev)
        {
            try { EventReceived?.Invoke(this, new EventReceivedEventArgs { EventType = ev.EventType, Event = ev, SourceGuid = ev.SourceEntity }); }
            catch (Exception ex) { UnhandledException?.Invoke(this, new UnhandledExceptionEventArgs(ex, false)); }
        }
    }

    public class ReportManager
    {
        private readonly Engine m_engine;
        internal ReportManager(Engine engine) { m_engine = engine; }

        public ReportQuery CreateReportQuery(ReportType type)
        {
            if (type == ReportType.DoorActivities) return new DoorActivityQuery(m_engine);
            return new EntityConfigurationQuery(m_engine);
        }
    }

    public class ActionManager
    {
        /// <summary>Makes an event of the type, from the source entity; it is raised once committed in a transaction.</summary>
        public Event BuildEvent(EventType type, Guid source)
        {
            Event ev = type == EventType.CustomEvent ? new CustomEventInstance() : new Event();
            ev.EventType = type;
            ev.SourceEntity = source;
            ev.Timestamp = DateTime.UtcNow;
            return ev;
        }
    }

    public class TransactionManager
    {
        private readonly Engine m_engine;
        internal TransactionManager(Engine engine) { m_engine = engine; }

        public EventTransaction CreateEventTransaction() => new EventTransaction();

        public void AddEventToTransaction(EventTransaction transaction, Event ev) => transaction.Events.Add(ev);

        /// <summary>Raises the transaction's events in the directory; False when the engine is not logged on.</summary>
        public bool CommitEventTransaction(EventTransaction transaction)
        {
            if (!m_engine.IsConnected) return false;
            foreach (Event ev in transaction.Events) SecurityCenter.RaiseEvent(ev);
            return true;
        }

        public Task ExecuteTransactionAsync(Action action)
        {
            m_engine.CheckConnected();
            return Task.Run(action);
        }
    }
}

namespace Genetec.Sdk.Workflows
{
    public class EventTransaction
    {
        public List<Events.Event> Events { get; } = new List<Events.Event>();
    }
}
