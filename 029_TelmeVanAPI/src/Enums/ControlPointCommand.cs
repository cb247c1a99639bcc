using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum ControlPointCommand : short
    {
        [EnumMember]
        Off = 1,
        [EnumMember]
        On = 2,
        /// <summary>
        /// Implicit values continue from On, so SinglePulse is 3 and RepeatingPulse is 4.
        /// </summary>
        [EnumMember]
        SinglePulse,
        // The name the API client (030) uses; not part of the data contract.
        Pulse = SinglePulse,
        [EnumMember]
        RepeatingPulse
    }
}
