/*
 * Holds the next lock state and a momentary unlock time, with a flag that controls whether the
 * time is written.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class NextLockStatus
    {
        [DataMember(Name = "nextLockState", Order = 1)]
        public string NextLockState { get; set; }

        [DataMember(Name = "momUnlckTm", Order = 2)]
        public int MomentaryUnlockTime { get; set; }
        
        public bool IncludeMomentaryUnlockTime;

        /// <summary>
        /// Serializers that honor the ShouldSerialize pattern write momUnlckTm only when
        /// IncludeMomentaryUnlockTime is true, so a zero time can be sent deliberately.
        /// </summary>
        public bool ShouldSerializeMomentaryUnlockTime()
        {
            return IncludeMomentaryUnlockTime; // rather than comparing to the default value
        }
    }
}
