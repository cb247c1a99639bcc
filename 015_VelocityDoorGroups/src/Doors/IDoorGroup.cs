/*
 * Public contract for a door group: its ID, an editable name, Tag and Alert flags, its doors as an
 * enumerator plus a count, calls to add, update and remove doors, and Delete and UpdateDoorGroup
 * returning IDoorGroupResult.
 */
using System.Collections.Generic;

namespace VelocityDoorGroups.Doors
{
    public interface IDoorGroup
    {
        int DoorGroupID { get; }
        string DoorGroupName { get; set; }
        bool Tag { get; set; }
        bool Alert { get; set; }
        IEnumerator<IDoorGroupDoor> Doors { get; }
        int DoorCount { get; }
        IDoorGroupDoor GetNewDoorGroupDoor();
        void AddDoorGroupDoor(IDoorGroupDoor oDoorGroupDoor);
        void UpdateDoorGroupDoor(IDoorGroupDoor oDoorGroupDoor);
        void RemoveDoorGroupDoor(IDoorGroupDoor oDoorGroupDoor);

        IDoorGroupResult Delete(bool bModifyRelatedItems);
        IDoorGroupResult UpdateDoorGroup();
		IDoorGroupResult UpdateDoorGroup(bool keepDoorGroupSame);
	}
}
