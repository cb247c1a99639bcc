/*
 * Serializable time zone mode that adds no members to IDBaseObject.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDTimeZoneMode : IDBaseObject
    {
    }
}
