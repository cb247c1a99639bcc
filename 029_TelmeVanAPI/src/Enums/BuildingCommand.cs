/*
 * Members take implicit values 0 to 3 in declaration order, so reordering them changes their
 * numeric values.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum BuildingCommand : short
    {
        [EnumMember]
        ActivateLockdown,
        [EnumMember]
        ClearLockdown,
        [EnumMember]
        ActivateLockout,
        [EnumMember]
        ClearLockout
    }
}
