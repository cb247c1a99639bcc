/*
 * Adds an int ValidForIcvt value to the id, name and description lookup row. The value is stored
 * as given, with no range check.
 */
namespace TelmeVan.LookupTables
{
    public class InputStatusTable : IDNameDescriptionLookupTable
    {
        public InputStatusTable(
            int id, 
            string name, 
            string description, 
            int validForIcvt) :

            base (
                    id, 
                    name, 
                    description)
        {
            ValidForIcvt = validForIcvt;
        }

        public int ValidForIcvt { get; private set; }
    }
}
