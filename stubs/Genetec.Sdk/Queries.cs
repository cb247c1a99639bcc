// Stand-in for the Security Center Platform SDK's report queries (see Engine.cs): answered from
// the stand-in directory SecurityCenter.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading.Tasks;

namespace Genetec.Sdk.Queries
{
    public abstract class ReportQuery
    {
        private readonly Engine m_engine;
        protected ReportQuery(Engine engine) { m_engine = engine; }

        /// <summary>Runs the query; not logged on: a failed result.</summary>
        public QueryCompletedEventArgs Query()
        {
            if (!m_engine.IsConnected)
                return new QueryCompletedEventArgs { Success = false, Error = ReportError.NotConnected, ErrorSeverity = ErrorSeverity.Error };
            return new QueryCompletedEventArgs { Success = true, Data = Run() };
        }

        public IAsyncResult BeginQuery(AsyncCallback callback, object state)
        {
            Task<QueryCompletedEventArgs> task = Task.Run(() => Query());
            if (callback != null) task.ContinueWith(t => callback(t));
            return task;
        }

        public QueryCompletedEventArgs EndQuery(IAsyncResult result) => ((Task<QueryCompletedEventArgs>)result).Result;

        protected abstract DataTable Run();
    }

    public class EntityTypeFilter
    {
        internal readonly List<EntityType> Types = new List<EntityType>();
        public void Add(EntityType type) => Types.Add(type);
        public int Count => Types.Count;
        /// <summary>
        /// The subtype argument is ignored here, so the filter keeps every entity of that type
        /// whatever its subtype; in the SDK, this overload narrows the filter to that subtype.
        /// </summary>
        public void Add(EntityType type, object subType) => Types.Add(type);
    }

    /// <summary>The guids (column 0) of the directory's entities of the filtered types, a page at a time.</summary>
    public class EntityConfigurationQuery : ReportQuery
    {
        internal EntityConfigurationQuery(Engine engine) : base(engine) { }
        public EntityTypeFilter EntityTypeFilter { get; } = new EntityTypeFilter();
        /// <summary>
        /// Run never reads this flag, so nothing extra is loaded; in the SDK, setting it also
        /// downloads the found entities into the engine's cache.
        /// </summary>
        public bool DownloadAllRelatedData { get; set; }
        public bool StrictResults { get; set; }
        public int Page { get; set; } = 1;
        /// <summary>0: no paging.</summary>
        public int PageSize { get; set; }

        protected override DataTable Run()
        {
            var table = new DataTable("EntityConfiguration");
            table.Columns.Add("Guid", typeof(Guid));
            IEnumerable<Entities.Entity> found = SecurityCenter.All.Where(e => EntityTypeFilter.Types.Contains(e.EntityType));
            if (PageSize > 0) found = found.Skip((Math.Max(Page, 1) - 1) * PageSize).Take(PageSize);
            foreach (Entities.Entity e in found) table.Rows.Add(e.Guid);
            return table;
        }
    }

    public class TimeRange
    {
        internal DateTime Start = DateTime.MinValue;
        internal DateTime End = DateTime.MaxValue;
        /// <summary>From start until now.</summary>
        public void SetTimeRange(DateTime start) { Start = start; End = DateTime.MaxValue; }
        public void SetTimeRange(DateTime start, DateTime end) { Start = start; End = end; }
    }

    /// <summary>The door activities of the listed doors in the time range (UTC).</summary>
    public class DoorActivityQuery : ReportQuery
    {
        internal DoorActivityQuery(Engine engine) : base(engine) { }
        public List<Guid> Doors { get; } = new List<Guid>();
        public bool SpecifiedStartTime { get; set; }
        public bool SpecifiedEndTime { get; set; }
        public TimeRange TimeRange { get; } = new TimeRange();

        protected override DataTable Run()
        {
            var table = new DataTable("DoorActivities");
            table.Columns.Add("Timestamp", typeof(DateTime));
            table.Columns.Add("EventType", typeof(int));
            foreach (string c in new[] { "UnitGuid", "DeviceGuid", "APGuid", "SourceGuid", "CredentialGuid", "CardholderGuid", "Credential2Guid" })
                table.Columns.Add(c, typeof(Guid));
            table.Columns.Add("TimeZone", typeof(string));
            table.Columns.Add("OccurrencePeriod", typeof(int));
            table.Columns.Add("AccessPointGroupGuid", typeof(Guid));
            foreach (DoorActivity a in SecurityCenter.DoorActivities)
            {
                if (!Doors.Contains(a.Door)) continue;
                if (SpecifiedStartTime && a.Timestamp < TimeRange.Start) continue;
                if (SpecifiedEndTime && a.Timestamp > TimeRange.End) continue;
                table.Rows.Add(a.Timestamp, (int)a.EventType, a.Unit, a.Device, a.AccessPoint, a.AccessPoint, a.Credential, a.Cardholder,
                               Guid.Empty, TimeZoneInfo.Utc.Id, 0, a.Door);
            }
            return table;
        }
    }
}
