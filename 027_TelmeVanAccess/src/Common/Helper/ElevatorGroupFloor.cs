using System;
using System.ComponentModel;

namespace TelmeVan.Access.Common.Helper
{
    /// <summary>
    /// Describes one elevator floor: its controller, floor number, elevator, and the output and
    /// input points that drive it. FloorCommand picks the scope of a command.
    /// </summary>
    public class ElevatorGroupFloor
    {
        /// <summary>
        /// The numeric values are explicit, so reordering the members does not change them.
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
        /// This constructor sets no input-point members. They stay 0 and null until assigned.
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
    }
}
