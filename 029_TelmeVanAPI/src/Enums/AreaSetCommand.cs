/*
 * Encodes commands for an access area as short values 1 to 7; zero is no member, so a
 * default-initialized field matches none of them.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum AreaSetCommand : short
    {
        [EnumMember]
        Disable = 1,
        [EnumMember]
        Enable = 2,
        [EnumMember]
        SetOccupancy = 3,
        [EnumMember]
        SetSpecialOccupancy = 4,
        [EnumMember]
        ClearOccupancy = 5,
        [EnumMember]
        DisableMultiOccupanceRules = 6,
        // Names the API client (030) uses; not part of the data contract.
        Off = Disable,
        On = Enable,
        SoftAPB = SetSpecialOccupancy,
        Trace = ClearOccupancy,
        APBOff = DisableMultiOccupanceRules,
        /// <summary>
        /// APBOn names EnableStandardMultiOccupancy, which is declared after it; C# resolves the
        /// alias by name, so it still equals 7.
        /// </summary>
        APBOn = EnableStandardMultiOccupancy,
        [EnumMember]
        EnableStandardMultiOccupancy = 7
    }
}
