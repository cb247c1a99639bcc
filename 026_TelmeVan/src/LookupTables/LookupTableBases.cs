// The entry types of the lookup lists in LookupTable: an ID with a name and/or a description.
namespace TelmeVan.LookupTables
{
    public class IDNameDescriptionLookupTable
    {
        public IDNameDescriptionLookupTable(int id, string name, string description)
        {
            ID = id;
            Name = name;
            Description = description;
        }

        public int ID { get; private set; }
        public string Name { get; private set; }
        public string Description { get; private set; }
    }

    public class IDDescriptionLookupTable
    {
        public IDDescriptionLookupTable(int id, string description)
        {
            ID = id;
            Description = description;
        }

        public int ID { get; private set; }
        public string Description { get; private set; }
    }

    public class IDNameLookupTable
    {
        public IDNameLookupTable(int id, string name)
        {
            ID = id;
            Name = name;
        }

        public int ID { get; private set; }
        public string Name { get; private set; }
    }

    /// <summary>A row of the ConfigurationSections table: a section and where it is stored (its type).</summary>
    public class ConfigSectionsTable : IDNameDescriptionLookupTable
    {
        public ConfigSectionsTable(int id, string name, string description, string type)
            : base(id, name, description)
        {
            Type = type;
        }

        public string Type { get; private set; }
    }
}
