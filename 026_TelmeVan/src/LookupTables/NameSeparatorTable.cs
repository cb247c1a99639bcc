/*
 * Holds one separator choice: an id, the separator string itself (marked not for translation) and
 * a description. The constructor sets all three once.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class NameSeparatorTable
    {
        public NameSeparatorTable(
            int separatorId, 
            [Localizable(false)]
            string separatorValue, 
            string description)
        {
            SeparatorId = separatorId;
            SeparatorValue = separatorValue;
            Description = description;
        }

        public int SeparatorId { get; private set; }
        public string SeparatorValue { get; private set; }
        public string Description { get; private set; }
    }
}
