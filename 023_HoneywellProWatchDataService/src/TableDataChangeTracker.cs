/*
 * Watches one SQL table for row changes through SqlTableDependency and forwards them in batches to
 * an IDataChangeNotifier under EntityName. Each change event only queues the changed row, and a
 * one-second timer drains the queue and sends the whole batch in a single notification. Dependency
 * errors are logged and sent straight to the notifier. Initialize must run before Start, because
 * Start and Stop use the dependency that Initialize creates. For example, three changes that land
 * within one tick go out as one NotifyDataChange call carrying a list of three rows.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Timers;
using Honeywell.ProWatch.Authorization.Repository.Abstractions;
using Microsoft.Extensions.Logging;
using TableDependency.SqlClient;
using TableDependency.SqlClient.Base.Abstracts;
using TableDependency.SqlClient.Base.Enums;
using TableDependency.SqlClient.Base.EventArgs;
using System.Text.Json;
using System.Transactions;

namespace Honeywell.ProWatch.DataService
{
    /// <summary>
    /// Subclasses choose TModel and set Mappings, and may override Filter and
    /// FormatDataChangedEvent to shape what is tracked and sent.
    /// </summary>
    public abstract class TableDataChangeTracker<TModel>
        : ITableDataChangeTracker, IDisposable where TModel : class, new()
    {
        private readonly Timer notifierTimer;
        protected readonly ILogger logger;
        /// <summary>
        /// The queue is concurrent because the change handler and the timer handler can run on
        /// different threads.
        /// </summary>
        private readonly ConcurrentQueue<TModel> notificationQueue = new ConcurrentQueue<TModel>();
        private readonly IDataChangeNotifier notifier;
        private SqlTableDependency<TModel> dependencyTracker;

        private bool isDisposed = false;


        /// <summary>
        /// Every argument is required and a null one throws ArgumentNullException. The timer is
        /// created disabled and only begins ticking in Start.
        /// </summary>
        protected TableDataChangeTracker(
            string entityName,
            string tableName,            
            string progPermission,
            string funcPermission,
            IDataChangeNotifier notifier,
            ILogger<TableDataChangeTracker<TModel>> logger
            )
        {
            this.logger = logger ?? throw new ArgumentNullException(nameof(logger));

            EntityName = entityName ?? throw new ArgumentNullException(nameof(entityName));                        
            TableName = tableName ?? throw new ArgumentNullException(nameof(tableName));            
            ProgPermission = progPermission ?? throw new ArgumentNullException(nameof(progPermission));
            FuncPermission = funcPermission ?? throw new ArgumentNullException(nameof(funcPermission));
            this.notifier = notifier ?? throw new ArgumentNullException(nameof(notifier));

            notifierTimer = new Timer
            {
                Interval = TimeSpan.FromSeconds(1).TotalMilliseconds,
            };
            notifierTimer.Elapsed += NotifierThread_TimerElapsedEvent;
            notifierTimer.Enabled = false;
        }

        public string EntityName { get; private set; }
        public string TableName { get; private set; }
        public string ProgPermission { get; private set; }
        public string FuncPermission { get; private set; }

        public virtual IModelToTableMapper<TModel> Mappings { get; protected set; }
        public virtual ITableDependencyFilter Filter => null;

        /// <summary>
        /// Reads Mappings and Filter from the subclass at this point, so they must be set before
        /// this call. A null Filter means no filter is passed to the dependency.
        /// </summary>
        public void Initialize(string connectionString)
        {
            dependencyTracker = new SqlTableDependency<TModel>(
                connectionString, 
                TableName,               
                mapper: Mappings,
                filter: Filter
                );


            dependencyTracker.OnError += DependencyTracker_OnError;
            dependencyTracker.OnChanged += TableDataChangedEventHandler;

            logger.LogInformation($"{TableName} : Table tracker Initialized.");
        }

        public void Start()
        {
            // In TableDependency these two arguments are the timeout and the watchdog timeout, in
            // seconds.
            dependencyTracker.Start(120, 180);
            notifierTimer.Start();

            logger.LogInformation($"{TableName} : Table tracker service started.");
        }


        public void Stop()
        {
            dependencyTracker.Stop();
            logger.LogInformation($"{TableName} : Table tracker service stopped.");
        }

        #region "Dispose"

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// A second call returns at once. Only a call from Dispose() releases the dependency and
        /// the timer, while the finalizer path just marks the object disposed.
        /// </summary>
        protected virtual void Dispose(bool isDisposing)
        {
            if (isDisposed)
            {
                return;
            }

            if (isDisposing)
            {
                dependencyTracker.Dispose();
                notifierTimer.Dispose();
            }

            isDisposed = true;
        }

        ~TableDataChangeTracker()
        {
            Dispose(false);
        }

        #endregion "Dispose"

        protected virtual object FormatDataChangedEvent(List<TModel> data)
        {
            return data;
        }

        private void DependencyTracker_OnError(object sender, ErrorEventArgs e)
        {
            logger.LogError("Error encountered : " + e.Error.Message);
            notifier.NotifyError(e.Error.Message);
        }

        /// <summary>
        /// The row is serialized here only for the log line. Only args.Entity is queued, so the
        /// change type is not passed on.
        /// </summary>
        private void TableDataChangedEventHandler(object sender, RecordChangedEventArgs<TModel> args)
        {
            var message = JsonSerializer.Serialize(args.Entity);
            logger.LogInformation("Data Change Event Received : " + message);
            this.notificationQueue.Enqueue(args.Entity);
        }
        /// <summary>
        /// Pauses the timer while it drains the queue, so that ticks do not overlap.
        /// </summary>
        private void NotifierThread_TimerElapsedEvent(object sender, ElapsedEventArgs e)
        {
            try
            {
                var notifications = new List<TModel>();
                this.notifierTimer.Enabled = false;
                while(this.notificationQueue.TryDequeue(out var notification))
                {
                    notifications.Add(notification);
                }
                // An empty queue sends nothing, so idle ticks make no notifier calls.
                if(notifications.Count > 0)
                {

                    var message = this.FormatDataChangedEvent(notifications);                    
                    // The returned task is not awaited here, and the lambda logs any failure
                    // reported to it.
                    notifier.NotifyDataChange(
                        this.EntityName,
                        message
                        ).SafeFireAndForget(false, ex => this.logger.LogError(ex, "NotifyDataChange invocation failed."));
                }
            }
            catch (Exception ex)
            {
                this.logger.LogError(ex, $"Unhandled exception occurred while processing {this.notificationQueue}");
            }
            finally
            {
                // This is in finally so that ticking resumes even after an exception.
                this.notifierTimer.Enabled = true;
            }
        }
    }
}
