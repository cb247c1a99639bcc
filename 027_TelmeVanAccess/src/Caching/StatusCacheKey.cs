/*
 * Identifies a cached status report by report type, database id and controller id; the nested
 * comparer lets dictionaries treat keys with equal fields as one entry.
 */
using TelmeVan.Access.Common.ReplyClasses;
using System.Collections.Generic;

namespace TelmeVan.Access.Caching
{
    public class StatusCacheKey
    {
        public StatusReportType ReportType { get; set; }

        public short DatabaseId { get; set; }

        public short ControllerId { get; set; }

        public class StatusCacheKeyComparer : IEqualityComparer<StatusCacheKey>
        {
            public bool Equals(StatusCacheKey x, StatusCacheKey y)
            {
                return ((x.ReportType == y.ReportType) 
                    && (x.DatabaseId == y.DatabaseId) 
                    && (x.ControllerId == y.ControllerId));
            }

            public int GetHashCode(StatusCacheKey obj)
            {
                // XORs the three fields, so keys with DatabaseId and ControllerId swapped (3 and
                // 5) hash alike, while Equals still tells them apart.
                return obj.ReportType.GetHashCode() ^ obj.DatabaseId ^ obj.ControllerId;
            }
        }

        [System.ComponentModel.Localizable(false)]
        public override string ToString()
        {

            // The output labels DatabaseId as Point.
            string myReport = string.Format("{0} - Controller:  {1} - Point:  {2}", ReportType.ToString(), ControllerId, DatabaseId);
            return myReport;
        }
    }
}
