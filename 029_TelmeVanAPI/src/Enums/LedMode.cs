using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    /// <summary>
    /// Modes 0 to 3 are real settings; 4 means none was given.
    /// </summary>
    [DataContract]
    public enum LedMode : short
    {
        [EnumMember]
        LedMode0 = 0,
        [EnumMember]
        LedMode1 = 1,
        [EnumMember]
        LedMode2 = 2,
        [EnumMember]
        LedMode3 = 3,
        // The name the API client (030) uses; not part of the data contract.
        Empty = Unspecified,
        // The name an access control reader starts with in the access UI; not part of the data
        // contract.
        Active = LedMode1,
        [EnumMember]
        Unspecified = 4
    }
}
