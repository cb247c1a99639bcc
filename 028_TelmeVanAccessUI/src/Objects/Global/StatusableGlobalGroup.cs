using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Caching;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.ReplyClasses;
using StatusReportType = TelmeVan.Access.Common.ReplyClasses.StatusReportType;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// A global group whose member points report live status; the members' statuses are rolled up
    /// into one status code for the group's icon.
    /// </summary>
    public abstract class StatusableGlobalGroup : GlobalGroup
    {
        /// <summary>
        /// The four status codes of the group, in the order secure, masked, alarm, semi-masked; -1
        /// where a group type has no such state.
        /// </summary>
        public readonly short GROUP_STATUS_SECURE;
        public readonly short GROUP_STATUS_MASKED;
        public readonly short GROUP_STATUS_ALARM;
        public readonly short GROUP_STATUS_SEMIMASKED;

        /// <summary>
        /// The last status of each member point, by its database id.
        /// </summary>
        public Dictionary<short, PointState> PointStatuses { get; } = new Dictionary<short, PointState>();

        /// <summary>
        /// The controller each member point was last reported by.
        /// </summary>
        public Dictionary<short, short> PointControllers { get; } = new Dictionary<short, short>();

        private readonly Dictionary<short, string> _pointNames = new Dictionary<short, string>();

        protected StatusableGlobalGroup(LinkNode linkNode, short secure, short masked, short alarm, short semiMasked)
            : base(linkNode)
        {
            GROUP_STATUS_SECURE = secure; GROUP_STATUS_MASKED = masked; GROUP_STATUS_ALARM = alarm; GROUP_STATUS_SEMIMASKED = semiMasked;
        }

        protected StatusableGlobalGroup(short databaseId, object parent, short secure, short masked, short alarm, short semiMasked)
            : base(databaseId, parent)
        {
            GROUP_STATUS_SECURE = secure; GROUP_STATUS_MASKED = masked; GROUP_STATUS_ALARM = alarm; GROUP_STATUS_SEMIMASKED = semiMasked;
        }

        protected StatusableGlobalGroup(short databaseId, object parent, List<short> points, short secure, short masked, short alarm, short semiMasked)
            : base(databaseId, parent, points)
        {
            GROUP_STATUS_SECURE = secure; GROUP_STATUS_MASKED = masked; GROUP_STATUS_ALARM = alarm; GROUP_STATUS_SEMIMASKED = semiMasked;
        }

        /// <summary>
        /// The status report type of the member points, which also picks the group's icon set.
        /// </summary>
        public abstract StatusReportType ReportType { get; }

        /// <summary>
        /// Reads the cached reports of the member points listed in the map and sets their statuses.
        /// </summary>
        public abstract void ProcessRolledUpStatus(StatusCacheManager cacheManager, short controllerId,
            Dictionary<StatusReportType, List<short>> mapReportTypeToPointIdsToUpdate);

        /// <summary>
        /// Records the status of one member point.
        /// </summary>
        protected void SetPointStatus(short controllerId, DatabaseIdStatus idStatus, PointState status, StatusReportType reportType)
        {
            PointStatuses[idStatus.DatabaseId] = status;
            PointControllers[idStatus.DatabaseId] = controllerId;
            _pointNames[idStatus.DatabaseId] = idStatus.Name;
        }

        /// <summary>
        /// The group's status code from its members: alarm wins over semi-masked, semi-masked over
        /// masked, masked over secure. A group type without a state falls back to the next one.
        /// </summary>
        public short RolledUpStatus()
        {
            var states = PointStatuses.Values.ToList();
            if (GROUP_STATUS_ALARM != -1 && states.Any(s => s == PointState.Alarm || s == PointState.Off))
                return GROUP_STATUS_ALARM;
            if (GROUP_STATUS_SEMIMASKED != -1 && states.Any(s => s == PointState.Masked) && states.Any(s => s != PointState.Masked))
                return GROUP_STATUS_SEMIMASKED;
            if (GROUP_STATUS_MASKED != -1 && states.Count > 0 && states.All(s => s == PointState.Masked))
                return GROUP_STATUS_MASKED;
            return GROUP_STATUS_SECURE;
        }

        /// <summary>
        /// The tooltip of the group's icon: its name, then each member point with a status.
        /// </summary>
        public string RolledUpHint()
        {
            var hint = new System.Text.StringBuilder(Name);
            foreach (var pair in PointStatuses)
            {
                string name;
                _pointNames.TryGetValue(pair.Key, out name);
                hint.AppendLine();
                hint.Append(string.IsNullOrEmpty(name) ? pair.Key.ToString() : name).Append(": ").Append(pair.Value);
            }
            return hint.ToString();
        }
    }
}
