/*
 * Short result codes for validating a user action. Valid is 0, and each contract member after it
 * has its own positive code, up to 11.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum UserValidationResult: short
    {
        [EnumMember]
        Valid = 0,
        [EnumMember]
        InvalidUser = 1,
        [EnumMember]
        InvalidPassword = 2,
        [EnumMember]
        UnableToAddNote = 3,
        [EnumMember]
        UnableToAcknowledge = 4,
        [EnumMember]
        UnableToAcknowledgeRequiresNotes = 5,
        [EnumMember]
        UnableToClear = 6,
        [EnumMember]
        UnableToClearNotAcknowledged = 7,
        [EnumMember]
        UnableToClearRequiresNotes = 8,
        [EnumMember]
        AccountExpired = 9,
        [EnumMember]
        AccountNotActivated = 10,
        // Names the API client (030) uses; not part of the data contract.
        InvalidRequest = UnableToAddNote,
        /// <summary>
        /// InvalidServiceCall names APINotLicensedOrConnected, which is declared after it, so it
        /// equals 11. InvalidRequest equals 3, so a result read back cannot tell an alias from its
        /// target.
        /// </summary>
        InvalidServiceCall = APINotLicensedOrConnected,
        [EnumMember]
        APINotLicensedOrConnected = 11
    }
}
