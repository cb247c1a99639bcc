/*
 * Holds one action type entry: an id, an enabled flag, a name and a description, set once by the
 * constructor. Enabled is a plain bool, so it has no unset state.
 */
namespace TelmeVan.LookupTables
{
    public class SCPActionTypeTable
    {
        public SCPActionTypeTable(
            int scpActionTypeId,
            bool enabled,
            string typeName,
            string typeDescription)
        {
            SCPActionTypeId = scpActionTypeId;
            Enabled = enabled;
            TypeName = typeName;
            TypeDescription = typeDescription;
        }

        public int SCPActionTypeId { get; private set; }
        public bool Enabled { get; private set; }
        public string TypeName { get; private set; }
        public string TypeDescription { get; private set; }
    }
}
