/*
 * Links a sub type id and a display state id to an icon id and a namespace id. All four are ints
 * set once by the constructor, so the compiler doesn't check their order at a call site.
 */
namespace TelmeVan.LookupTables
{
    public class DefaultIconStateTable
    {
        public DefaultIconStateTable(
            int subTypeId,
            int displayStateId,
            int iconId,
            int nameSpaceId)
        {
            SubTypeId = subTypeId;
            DisplayStateId = displayStateId;
            IconId = iconId;
            NameSpaceId = nameSpaceId;
        }

        public int SubTypeId { get; private set; }
        public int DisplayStateId { get; private set; }
        public int IconId { get; private set; }
        public int NameSpaceId { get; private set; }
    }
}
