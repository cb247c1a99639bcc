/*
 * Adds a directory string to an id, name and description lookup row. The directory is stored
 * exactly as given, with no path checks.
 */
namespace TelmeVan.LookupTables
{
    public class DefaultFileShareTable : IDNameDescriptionLookupTable
    {
        public DefaultFileShareTable(
            int id,
            string name, 
            string description, 
            string directory) : 
            
            base (
                    id, 
                    name, 
                    description)
        {
            Directory = directory;
        }

        public string Directory { get; private set; }
    }
}
