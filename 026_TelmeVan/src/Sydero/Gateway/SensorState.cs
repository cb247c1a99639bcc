/*
 * Holds the lock and door sensor readings reported through a gateway as strings, with a read-only
 * AsBool view for most of them. Two equality rules exist side by side: the instance Equals
 * overload compares a subset of eight readings, while the static EqualityComparer compares all
 * seventeen and supplies a matching hash. Neither replaces object.Equals, so plain ==,
 * Equals(object) and default hashed collections still compare by reference.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using System;

namespace TelmeVan.Sydero.Gateway
{
    /// <summary>
    /// DataMember attributes here set wire names but no Order, unlike the other gateway contracts.
    /// </summary>
    [DataContract]
    public class SensorState
    {
        [DataMember(Name = "locked")]
        public string Locked { get; set; }

        /// <summary>
        /// Every AsBool property tests for exactly "T" with ordinal comparison, so "F", "t",
        /// "true", an empty string and null all read as false.
        /// </summary>
        public bool LockedAsBool
        {
            get { return Locked == "T"; }
        }
       
        [DataMember(Name = "auxPosition")]
        public string AuxilaryPosition { get; set; }

        public bool AuxilaryPositionAsBool
        {
            get { return AuxilaryPosition == "T"; }
        }
       
        [DataMember(Name = "alarmPosition")]
        public string AlarmPosition { get; set; }

        public bool AlarmPositionAsBool
        {
            get { return AlarmPosition == "T"; }
        }
        
        [DataMember(Name = "lockClutched")]
        public string LockClutched { get; set; }

        public bool LockClutchedAsBool
        {
            get { return LockClutched == "T"; }
        }
        
        /// <summary>
        /// The two battery statuses have no AsBool view and are only ever compared as raw strings.
        /// </summary>
        [DataMember(Name = "primaryBatteryStatus")]
        public string PrimaryBatteryStatus { get; set; }

        [DataMember(Name = "rtcBatteryStatus")]
        public string RtcBatteryStatus { get; set; }
       
        [DataMember(Name = "doorOpen")]
        public string DoorOpen { get; set; }

        public bool DoorOpenAsBool
        {
            get { return DoorOpen == "T"; }
        }
        
        [DataMember(Name = "ipbActive")]
        public string IpbActive { get; set; }

        public bool IpbActiveAsBool
        {
            get { return IpbActive == "T"; }
        }
        
        [DataMember(Name = "rexActive")]
        public string RexActive { get; set; }

        public bool RexActiveAsBool
        {
            get { return RexActive == "T"; }
        }
        
        [DataMember(Name = "renActive")]
        public string RenActive { get; set; }

        public bool RenActiveAsBool
        {
            get { return RenActive == "T"; }
        }
        
        [DataMember(Name = "relActive")]
        public string RelActive { get; set; }

        public bool RelActiveAsBool
        {
            get { return RelActive == "T"; }
        }
        
        [DataMember(Name = "deadBoltExtended")]
        public string DeadBoltExtended { get; set; }

        public bool DeadBoltExtendedAsBool
        {
            get { return DeadBoltExtended == "T"; }
        }
        
        [DataMember(Name = "keyOverrideActive")]
        public string KeyOverrideActive { get; set; }

        public bool KeyOverrideActiveAsBool
        {
            get { return KeyOverrideActive == "T"; }
        }
        
        [DataMember(Name = "fdrActive")]
        public string FdrActive { get; set; }

        public bool FdrActiveAsBool
        {
            get { return FdrActive == "T"; }
        }
        
        [DataMember(Name = "tamperOpen")]
        public string TamperOpen { get; set; }

        public bool TamperOpenAsBool
        {
            get { return TamperOpen == "T"; }
        }
        
        [DataMember(Name = "magTamperDetected")]
        public string MagTamperDetected { get; set; }

        public bool MagTamperDetectedAsBool
        {
            get { return MagTamperDetected == "T"; }
        }
        
        [DataMember(Name = "rdrTamperDetected")]
        public string RdrTamperDetected { get; set; }

        public bool RdrTamperDetectedAsBool
        {
            get { return RdrTamperDetected == "T"; }
        }

        // Compares only the values of the lock that are checked when retrieved by the gateway.
        public bool Equals(SensorState sensorStateToCompare)
        {
            // This is an overload taking SensorState, not an override of Equals(object), so it
            // runs only when called with a SensorState-typed argument.
            if (sensorStateToCompare == null)
            {
                return false; // Don't equal to null, obviously.
            }

            // Compares eight readings ordinally; AuxilaryPosition, AlarmPosition, LockClutched,
            // IpbActive, RenActive, RelActive, DeadBoltExtended, KeyOverrideActive and
            // RdrTamperDetected are ignored, so two states that differ only in DeadBoltExtended
            // are equal here but unequal under EqualityComparer.
            return
                string.Equals(RexActive, sensorStateToCompare.RexActive, StringComparison.Ordinal) &&
                string.Equals(FdrActive, sensorStateToCompare.FdrActive, StringComparison.Ordinal) &&
                string.Equals(TamperOpen, sensorStateToCompare.TamperOpen, StringComparison.Ordinal) &&
                string.Equals(MagTamperDetected, sensorStateToCompare.MagTamperDetected, StringComparison.Ordinal) &&
                string.Equals(RtcBatteryStatus, sensorStateToCompare.RtcBatteryStatus, StringComparison.Ordinal) &&
                string.Equals(Locked, sensorStateToCompare.Locked, StringComparison.Ordinal) &&
                string.Equals(PrimaryBatteryStatus, sensorStateToCompare.PrimaryBatteryStatus, StringComparison.Ordinal) &&
                string.Equals(DoorOpen, sensorStateToCompare.DoorOpen, StringComparison.Ordinal);
        }
            
        /// <summary>
        /// This should not be used to compare "Sensor States", but rather check if any individual values are changed.
        /// </summary>
        public static IEqualityComparer<SensorState> EqualityComparer { get; } = new SensorStateEqualityComparer();

        /// <summary>
        /// Compares all seventeen string readings, for use with Distinct, dictionaries or sets that
        /// need every reading to match.
        /// </summary>
        private sealed class SensorStateEqualityComparer : IEqualityComparer<SensorState>
        {
            public bool Equals(SensorState x, SensorState y)
            {
                // Handles the same instance and two nulls (both give true) before any member is
                // read.
                if (ReferenceEquals(x, y)) return true;
                if (ReferenceEquals(x, null)) return false;
                if (ReferenceEquals(y, null)) return false;
                // An instance of a derived type never equals a plain SensorState, even with
                // identical readings.
                if (x.GetType() != y.GetType()) return false;
                // string.Equals here is ordinal and case-sensitive, so "T" and "t" count as
                // different, and two nulls count as equal.
                return
                    string.Equals(x.Locked, y.Locked) &&
                    string.Equals(x.AuxilaryPosition, y.AuxilaryPosition) &&
                    string.Equals(x.AlarmPosition, y.AlarmPosition) &&
                    string.Equals(x.LockClutched, y.LockClutched) &&
                    string.Equals(x.PrimaryBatteryStatus, y.PrimaryBatteryStatus) &&
                    string.Equals(x.RtcBatteryStatus, y.RtcBatteryStatus) &&
                    string.Equals(x.DoorOpen, y.DoorOpen) &&
                    string.Equals(x.IpbActive, y.IpbActive) &&
                    string.Equals(x.RexActive, y.RexActive) &&
                    string.Equals(x.RenActive, y.RenActive) &&
                    string.Equals(x.RelActive, y.RelActive) &&
                    string.Equals(x.DeadBoltExtended, y.DeadBoltExtended) &&
                    string.Equals(x.KeyOverrideActive, y.KeyOverrideActive) &&
                    string.Equals(x.FdrActive, y.FdrActive) &&
                    string.Equals(x.TamperOpen, y.TamperOpen) &&
                    string.Equals(x.MagTamperDetected, y.MagTamperDetected) &&
                    string.Equals(x.RdrTamperDetected, y.RdrTamperDetected);
            }
            
            /// <summary>
            /// obj must not be null; a null argument throws NullReferenceException at the first
            /// property read.
            /// </summary>
            public int GetHashCode(SensorState obj)
            {
                // unchecked makes the repeated multiplication by 397 wrap around on overflow
                // instead of throwing in a checked build.
                unchecked
                {
                    // A null reading adds 0; e.g. with only Locked set, the result is Locked's
                    // hash times 397 sixteen times, wrapped to 32 bits.
                    var hashCode = (obj.Locked != null ? obj.Locked.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.AuxilaryPosition != null ? obj.AuxilaryPosition.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.AlarmPosition != null ? obj.AlarmPosition.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.LockClutched != null ? obj.LockClutched.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.PrimaryBatteryStatus != null ? obj.PrimaryBatteryStatus.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.RtcBatteryStatus != null ? obj.RtcBatteryStatus.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.DoorOpen != null ? obj.DoorOpen.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.IpbActive != null ? obj.IpbActive.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.RexActive != null ? obj.RexActive.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.RenActive != null ? obj.RenActive.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.RelActive != null ? obj.RelActive.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.DeadBoltExtended != null ? obj.DeadBoltExtended.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.KeyOverrideActive != null ? obj.KeyOverrideActive.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.FdrActive != null ? obj.FdrActive.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.TamperOpen != null ? obj.TamperOpen.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.MagTamperDetected != null ? obj.MagTamperDetected.GetHashCode() : 0);
                    hashCode = (hashCode * 397) ^ (obj.RdrTamperDetected != null ? obj.RdrTamperDetected.GetHashCode() : 0);
                    // Uses the same seventeen members as Equals, so states that compare equal
                    // always produce the same hash.
                    return hashCode;
                }
            }
        }
    }
}
