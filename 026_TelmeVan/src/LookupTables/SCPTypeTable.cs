/*
 * Holds one SCP type entry: an id, a name, a description and the integers NumMsp1Ports, SIOCnt and
 * MemoryId, all set in the constructor.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class SCPTypeTable
    {
        /// <summary>
        /// Here name is left open to translation, while description is marked Localizable(false).
        /// </summary>
        public SCPTypeTable(
            int scpTypeId, 
            string name, 
            [Localizable(false)]
            string description, 
            int numMsp1Ports, 
            int sioCnt, 
            int memoryId)
        {
            SCPTypeId = scpTypeId;
            Name = name;
            Description = description;
            NumMsp1Ports = numMsp1Ports;
            SIOCnt = sioCnt;
            MemoryId = memoryId;
        }

        public int SCPTypeId { get; private set; }
        public string Name { get; private set; }
        public string Description { get; private set; }
        public int NumMsp1Ports { get; private set; }
        public int SIOCnt { get; private set; }
        public int MemoryId { get; private set; }
    }
}
