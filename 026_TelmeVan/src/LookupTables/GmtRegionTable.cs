/*
 * Holds a GMT region id, an integer offset and a description marked not for translation. The gmtId
 * argument is stored under the property name Id.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class GmtRegionTable
    {
        public GmtRegionTable(
            int gmtId, 
            int gmtOffset, 
            [Localizable(false)]
            string description)
        {
            Id = gmtId;
            GmtOffset = gmtOffset;
            Description = description;
        }

        public int Id { get; private set; }
        public int GmtOffset { get; private set; }
        public string Description { get; private set; }
    }
}
