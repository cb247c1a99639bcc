/*
 * Links an SCP type id to a memory id. Both ints are set by the constructor and have no other
 * setter.
 */
namespace TelmeVan.LookupTables
{
    public class SCPMemoryTypeTable
    {
        public SCPMemoryTypeTable(
            int scpTypeId, 
            int memoryId)
        {
            SCPTypeId = scpTypeId;
            MemoryId = memoryId;
        }

        public int SCPTypeId { get; private set; }
        public int MemoryId { get; private set; }
    }
}
