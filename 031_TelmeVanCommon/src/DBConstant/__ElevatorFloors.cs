/*
 * Holds two integer constants and the table, procedure, parameter and column names for elevator
 * floors.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ElevatorFloors
    {
        /// <summary>
        /// These two members are int values, unlike the string members of these classes.
        /// </summary>
        public const int ElevatorFloorNameSpaceID = 129;

        public const int ElevatorFloorGroupNameSpaceID = 141;

        public const string TableElevatorFloors = "ElevatorFloors";

        /// <summary>
        /// Create, delete, lookup and a trigger read are named, with no plain read or update
        /// procedure.
        /// </summary>
        public const string SPCreateElevatorFloors = "ID_ElevatorFloorsCreate";
        public const string SPDeleteElevatorFloors = "ID_ElevatorFloorsDelete";
        public const string SPLookupElevatorFloors = "ID_ElevatorFloorsLookup";
        public const string SPReadElevatorFloorsTrigger = "ID_ElevatorFloorsTriggerRead";

        // Params
        public const string SPParamAcrId = "@ACR_ID";
        public const string SPParamInputId = "@Input_ID";
        public const string SPParamOutputId = "@Output_ID";
        public const string SPParamElevatorReader = "@ElevatorReader";
        public const string SPParamFloorNumber = "@FloorNumber";
        public const string SPParamNodeID = "@Node_ID";

        // Columns
        public const string ColumnElevatorFloorID = "ElevatorFloor_ID";
        public const string ColumnAcrId = "ACR_ID";
        public const string ColumnInputId = "Input_ID";
        public const string ColumnOutputId = "Output_ID";
        public const string ColumnFloorNumber = "FloorNumber";
        public const string ColumnNodeId = "Node_ID";
    }
}
