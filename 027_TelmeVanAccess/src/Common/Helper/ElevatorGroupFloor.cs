/*
 * Describes one floor an elevator can unlock, with its controller, elevator and output point, and
 * builds the list of such floors for an elevator group straight from the data context. Elevator
 * and name lookups are loaded into dictionaries up front. The floor rows are then read in one
 * pass, elevator by elevator.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.Access.Common.Helper
{
    public class ElevatorGroupFloor
    {
        /// <summary>
        /// Each alias shares the value of the scope above it, so casts and comparisons treat the
        /// two names as one, and a stored 1 may turn into text as either ElevatorFloors or
        /// Public_Floors.
        /// </summary>
        public enum FloorType
        {
            AllFloors = 0, ElevatorFloors = 1, SingleFloor = 2,

            // The names the access UI's unlock controls use for the scopes above.
            All_Floors = AllFloors, Public_Floors = ElevatorFloors, Unlock_Floor = SingleFloor,

            // A floor reached through an output of its own: the next free number.
            AssociatedOutput = 3
        }

        public short ScpId { get; set; }
        public Int16 FloorNumber { get; set; }
        public Int16 ElevatorId { get; set; }
        [Localizable(false)]
        public String ElevatorName { get; set; }
        public Int16 ElevatorMercuryIndex { get; set; }

        public Int16 OutputPointId { get; set; }
        [Localizable(false)]
        public String OutputPointName { get; set; }
        [Localizable(false)]
        public String OutputPointDescription { get; set; }
        
        public Int16 InputPointId { get; set; }
        [Localizable(false)]
        public String InputPointName { get; set; }
        [Localizable(false)]
        public String InputPointDescription { get; set; }

        public FloorType FloorCommand { get; set; }

        public ElevatorGroupFloor()
        {
        }

        /// <summary>
        /// The input point fields are not set here and keep their defaults of 0 and null.
        /// </summary>
        public ElevatorGroupFloor(Int16 outputPointId, short scpId, Int16 floorNumber, Int16 elevatorId, String elevatorName, Int16 elevatorMercuryIndex, String outputPointName, String outputPointDescription,  FloorType command)
        {
            OutputPointId = outputPointId;
            ScpId = scpId;
            FloorNumber = floorNumber;
            ElevatorId = elevatorId;
            ElevatorName = elevatorName;
            ElevatorMercuryIndex = elevatorMercuryIndex;
            OutputPointName = outputPointName;
            OutputPointDescription = outputPointDescription;
            FloorCommand = command;
        }
    

        /// <summary>
        /// The floors of an elevator group's elevators, elevator by elevator in floor order, each
        /// named after its elevator and floor. With allFloorsItem the list starts with the item
        /// that stands for all of them (output -1), named allFloorsText.
        /// </summary>
        public static List<ElevatorGroupFloor> GetElevatorGroupFloorList(IPremisysDataContext db, short elevatorGroupId, bool allFloorsItem, string allFloorsText = null)
        {
            var floors = new List<ElevatorGroupFloor>();
            if (allFloorsItem)
                floors.Add(new ElevatorGroupFloor { OutputPointId = -1, OutputPointName = allFloorsText, FloorCommand = FloorType.AllFloors });
            // The group's member ids are used directly as reader ids, which the later lookups
            // match against ACR_ID.
            var elevatorIds = db.GlobalGroupPoints
                .Where(p => p.NameSpace_ID == NameSpaceIdEnum.ElevatorGroup && p.GlobalGroup_ID == elevatorGroupId)
                .Select(p => p.GlobalGroupPoint_ID).ToList();
            // ToDictionary throws if two readers share an ACR_ID. A floor whose ACR_ID has no
            // reader here makes the indexer below throw KeyNotFoundException.
            var elevators = db.AccessControlReaders.Where(a => elevatorIds.Contains(a.ACR_ID)).ToDictionary(a => a.ACR_ID);
            var elevatorNames = db.Nodes
                .Where(n => n.NameSpace_ID == NameSpaceIdEnum.Elevator && elevatorIds.Contains(n.Node_ID))
                .ToDictionary(n => n.Node_ID, n => n.Name);
            foreach (var floor in db.ElevatorFloors.Where(f => elevatorIds.Contains(f.ACR_ID)).OrderBy(f => f.ACR_ID).ThenBy(f => f.FloorNumber))
            {
                var elevator = elevators[floor.ACR_ID];
                string elevatorName;
                // A missing name leaves elevatorName null, and concatenation treats null as empty.
                // A floor named Lobby on an unnamed elevator is therefore labelled " - Lobby", and
                // on elevator Car A it is "Car A - Lobby".
                elevatorNames.TryGetValue(floor.ACR_ID, out elevatorName);
                // A floor with no output gets -1, the same id as the all-floors item, and a floor
                // with no number gets 0. The reader's SCP_ID and Mercury_ACR_Index must be set,
                // since .Value on a null throws InvalidOperationException.
                floors.Add(new ElevatorGroupFloor(floor.Output_ID ?? -1, elevator.SCP_ID.Value, floor.FloorNumber ?? 0, elevator.ACR_ID,
                    elevatorName, elevator.Mercury_ACR_Index.Value, elevatorName + " - " + floor.Name, floor.Name, FloorType.SingleFloor));
            }
            return floors;
        }
    }
}
