/*
 * Public contract for a master door group: its ID, an editable name and flags, member door groups
 * as an enumerator with a count, and checks, adds and removals by door group ID, plus Delete and
 * Update returning IDoorGroupResult.
 */
using System.Collections;
using System.Data.OleDb;
using System.Security.Principal;
using System.Collections.Generic;
using CommonVMONet;
using Microsoft.Win32;
using VelocityDoorGroups.Doors;

namespace VelocityDoorGroups.MasterDoors
{
    public interface IMasterDoorGroup
    {
        int MasterDoorGroupID { get; }
        string MasterDoorGroupName { get; set; }
        bool Tag { get; set; }
        bool Alert { get; set; }
        IEnumerator<IDoorGroup> DoorGroups { get; }
        int DoorGroupCount { get; }
        bool DoorGroupExists(int iDoorGroupId);
        void AddDoorGroup(int iDoorGroupId);
        void RemoveDoorGroup(int iDoorGroupId);
        IDoorGroupResult Delete(bool bModifyRelatedItems);
        IDoorGroupResult Update();
    }
}
