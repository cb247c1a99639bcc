/*
 * Copies a time zone command's ID, name and description from a lookup table row into a
 * serializable object whose setters are private.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class TimeZoneCommand
    {
        /// <summary>
        /// Reads the three fields once, at construction; later changes to the row's properties are
        /// not reflected here.
        /// </summary>
        public TimeZoneCommand(TelmeVan.LookupTables.IDNameDescriptionLookupTable timeZoneCommand)
        {
            TimeZoneCommandId = (short)timeZoneCommand.ID;
            Name = timeZoneCommand.Name;
            Description = timeZoneCommand.Description;
        }

        [DataMember]
        public short TimeZoneCommandId { get; private set; }

        [DataMember]
        public string Name { get; private set; }

        [DataMember]
        public string Description { get; private set; }
    }
}
