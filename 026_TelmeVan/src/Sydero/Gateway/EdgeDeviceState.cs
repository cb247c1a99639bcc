/*
 * Reports one edge device's link id together with its sensor and lock status, and gives two ways
 * to compare such reports by value. A static EqualityComparer, backed by a private nested class,
 * suits hash-based collections, while the instance Equals overload compares the same three members
 * directly. Both compare LinkId ordinally and leave the two statuses to their own types.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class EdgeDeviceState
    {
        [DataMember(Name = "linkId", Order = 1)]
        public string LinkId { get; set; }

        [DataMember(Name = "sensorStatus", Order = 2)]
        public SensorState SensorStatus { get; set; }

        [DataMember(Name = "lockStatus", Order = 3)]
        public CurrentLockStatus LockStatus { get; set; }

        private sealed class EdgeDeviceStateEqualityComparer : IEqualityComparer<EdgeDeviceState>
        {
            public bool Equals(EdgeDeviceState x, EdgeDeviceState y)
            {
                if (ReferenceEquals(x, y)) return true;
                if (ReferenceEquals(x, null)) return false;
                if (ReferenceEquals(y, null)) return false;
                // Requires identical runtime types, so an instance of a subclass never equals a
                // plain EdgeDeviceState here.
                if (x.GetType() != y.GetType()) return false;
                return string.Equals(x.LinkId, y.LinkId) 
                    && SensorState.EqualityComparer.Equals(x.SensorStatus, y.SensorStatus) 
                    && CurrentLockStatus.EqualityComparer.Equals(x.LockStatus, y.LockStatus);
            }

            public int GetHashCode(EdgeDeviceState obj)
            {
                unchecked
                {
                    // Each step multiplies by 397 and XORs in the next member's hash inside
                    // unchecked, so overflow wraps instead of throwing, and a null member adds 0.
                    // With LinkId hashing to 1 and both statuses null, the value goes 1, then 397,
                    // then 157609.
                    var hashCode = (obj.LinkId != null ? obj.LinkId.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.SensorStatus != null ? obj.SensorStatus.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.LockStatus != null ? obj.LockStatus.GetHashCode() : 0);
                    return hashCode;
                }
            }
        }

        public static IEqualityComparer<EdgeDeviceState> EqualityComparer { get; } = new EdgeDeviceStateEqualityComparer();

        public bool Equals(EdgeDeviceState edgeDeviceStateToCompare)
        {
            if (null == edgeDeviceStateToCompare)
            {
                return (false);
            }

            return (string.Equals(LinkId, edgeDeviceStateToCompare.LinkId, StringComparison.Ordinal)
                    && (SensorStatus.Equals(edgeDeviceStateToCompare.SensorStatus))
                    && (LockStatus.Equals(edgeDeviceStateToCompare.LockStatus)));
        }
    }
}
