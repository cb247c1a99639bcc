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
        [EnumMember]
        Unspecified = 4
    }
}
