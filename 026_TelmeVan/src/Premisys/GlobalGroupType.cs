namespace TelmeVan.Premisys
{
    /// <summary>
    /// Unknown is 6, not 0, so a default value means MonitorPoint.
    /// </summary>
    public enum GlobalGroupType
    {
        MonitorPoint = 0,
        ControlPoint = 1,
        Elevator = 2,
        Door = 3,
        AlarmPointGroup = 4,
        ElevatorFloorGroup = 5,
        Unknown = 6,

        // The names the access UI uses for the group types above.
        MonitorPoints = MonitorPoint,
        ControlPoints = ControlPoint,
        Elevators = Elevator,
        Doors = Door,
        AlarmPoints = AlarmPointGroup,
        ElevatorFloor = ElevatorFloorGroup,
        ElevatorFloors = ElevatorFloorGroup
    }
}
