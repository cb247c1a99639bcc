using System.Runtime.Serialization;

namespace TelmeVan.Sydero.NdeLock
{
    /// <summary>
    /// Asynchronous event reported by an NDE lock
    /// </summary>
    [DataContract]
    public class NdeAsyncEventModel
    {
        /// <summary>
        /// Lock Serial Number
        /// </summary>
        [DataMember]
        public string LockSerialNumber { get; set; }

        /// <summary>
        /// Time of the event as a hex code
        /// </summary>
        [DataMember]
        public string Time { get; set; }

        /// <summary>
        /// Describes the Type of the Event as a hex code.
        /// </summary>
        [DataMember]
        public string Event { get; set; }

        /// <summary>
        /// User Code number. Only valid if Event is User Defined (0300 0401 - 03FF FFFF)
        /// </summary>
        [DataMember]
        public long User { get; set; }
    }
}
