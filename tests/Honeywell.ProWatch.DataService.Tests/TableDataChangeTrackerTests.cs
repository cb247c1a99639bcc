/*
 * Drives TableDataChangeTracker through SqlTableDependency<BadgeRow>'s static TableChanged and
 * TableError hooks, which raise a change or an error for a named table, and records what the
 * tracker hands to IDataChangeNotifier. The tests expect three things: changes arrive as one
 * List<BadgeRow> per batch under the entity name; a throwing notifier loses only its own batch;
 * and an error reaches NotifyError as the exception's message. Delivery is asynchronous, so the
 * tests poll with WaitFor before disposing the tracker.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using System.Threading.Tasks;
using Honeywell.ProWatch.Authorization.Repository.Abstractions;
using Honeywell.ProWatch.DataService;
using Microsoft.Extensions.Logging.Abstractions;
using TableDependency.SqlClient;
using TableDependency.SqlClient.Base.Enums;
using Xunit;

public class TableDataChangeTrackerTests
{
    public class BadgeRow
    {
        public string ID { get; set; }
    }

    private class BadgeTracker : TableDataChangeTracker<BadgeRow>
    {
        /// <summary>
        /// "Badge" is the entity name passed to NotifyDataChange, and tableName decides which
        /// table's events reach this tracker.
        /// </summary>
        public BadgeTracker(string tableName, IDataChangeNotifier notifier)
            : base("Badge", tableName, "prog", "func", notifier, NullLogger<TableDataChangeTracker<BadgeRow>>.Instance)
        {
        }
    }

    private class Notifier : IDataChangeNotifier
    {
        /// <summary>
        /// Sent is guarded by its own lock because the notifier may run on a different thread from
        /// the test that reads Count.
        /// </summary>
        public readonly List<(string Entity, object Payload)> Sent = new List<(string, object)>();
        public readonly List<string> Errors = new List<string>();
        public int FailingCalls;

        public Task NotifyDataChange(string entityName, object payload)
        {
            lock (Sent)
            {
                // Post-decrement: with FailingCalls = 1, the first call sees 1, throws and leaves
                // 0. Later calls see 0 or less, go negative and record the batch.
                if (FailingCalls-- > 0)
                    throw new InvalidOperationException("client gone");
                Sent.Add((entityName, payload));
            }
            return Task.CompletedTask;
        }

        public void NotifyError(string message) => Errors.Add(message);

        public int Count
        {
            get { lock (Sent) return Sent.Count; }
        }
    }

    private static void WaitFor(Func<bool> condition)
    {
        var watch = Stopwatch.StartNew();
        // Polls every 50 ms for up to 5 seconds and returns quietly on timeout, leaving the
        // assertions after it to report the failure.
        while (!condition() && watch.Elapsed < TimeSpan.FromSeconds(5))
            Thread.Sleep(50);
    }

    private static void Change(string table, string id) =>
        SqlTableDependency<BadgeRow>.TableChanged(table, new BadgeRow { ID = id }, ChangeType.Update);

    [Fact]
    public void ChangesOfOneSecondReachTheNotifierAsOneBatch()
    {
        var notifier = new Notifier();
        using (var tracker = new BadgeTracker("BADGE", notifier))
        {
            tracker.Initialize("Server=localhost;Database=PWNT");
            tracker.Start();
            Change("BADGE", "1");
            Change("BADGE", "2");

            WaitFor(() => notifier.Count > 0);
        }

        // Both changes were raised back to back, so they must arrive together in a single call, in
        // the order they were raised.
        var (entity, payload) = Assert.Single(notifier.Sent);
        Assert.Equal("Badge", entity);
        var rows = Assert.IsType<List<BadgeRow>>(payload);
        Assert.Equal(new[] { "1", "2" }, rows.ConvertAll(r => r.ID));
    }

    [Fact]
    public void NotifierThatThrowsDoesNotStopLaterBatches()
    {
        var notifier = new Notifier { FailingCalls = 1 };
        using (var tracker = new BadgeTracker("BADGE_C", notifier))
        {
            tracker.Initialize("Server=localhost;Database=PWNT");
            tracker.Start();
            Change("BADGE_C", "lost");
            // Waiting until the failing call has happened puts "kept" into a later batch than
            // "lost".
            WaitFor(() => notifier.FailingCalls == 0);
            Change("BADGE_C", "kept");

            WaitFor(() => notifier.Count > 0);
        }

        var rows = (List<BadgeRow>)Assert.Single(notifier.Sent).Payload;
        Assert.Equal("kept", Assert.Single(rows).ID);
    }

    [Fact]
    public void TrackingErrorReachesNotifyError()
    {
        var notifier = new Notifier();
        using (var tracker = new BadgeTracker("EVLOG", notifier))
        {
            tracker.Initialize("Server=localhost;Database=PWNT");
            tracker.Start();
            SqlTableDependency<BadgeRow>.TableError("EVLOG", new Exception("Service Broker is off"));
        }

        // There is no wait before disposal here, so the error must already have reached
        // NotifyError by the time the tracker is disposed.
        Assert.Equal(new[] { "Service Broker is off" }, notifier.Errors);
    }
}
