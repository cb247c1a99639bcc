/*
 * Lists reader modes as a serializable data contract enum whose serialized form is the member
 * name, so renaming a member breaks existing clients.
 */
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwReaderMode 
    {
        /// <summary>
        /// UNKNOWN is 0 and thus the default of an unassigned field.
        /// </summary>
        [EnumMember]
        UNKNOWN = 0,
        [EnumMember]
        DISABLED = 1,
        [EnumMember]
        LOCKED = 2,
        [EnumMember]
        UNLOCKED = 3,
        [EnumMember]
        ACCESS = 4,
        [EnumMember]
        FACMODE = 5,
        [EnumMember]
        CARDONLY = 6,
        [EnumMember]
        PINONLY = 7,
        [EnumMember]
        CARDANDPIN = 8,
        [EnumMember]
        CARDORPIN = 9,
        [EnumMember]
        NORMAL = 10,
    }
}
