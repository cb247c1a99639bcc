namespace TelmeVan
{
    /// <summary>
    /// The node namespaces whose actions ApiBaseObject offers, numbered as NameSpaceIdEnum numbers
    /// them. The kinds that NameSpaceIdEnum does not list get negative values, which no node has.
    /// </summary>
    public enum Namespace
    {
        TimeZone = NameSpaceIdEnum.TimeZone,
        MonitorPoint = NameSpaceIdEnum.MonitorPoint,
        ControlPoint = NameSpaceIdEnum.ControlPoint,
        AccessArea = NameSpaceIdEnum.AccessArea,
        MonitorPointGroup = NameSpaceIdEnum.MPG,
        ACR = NameSpaceIdEnum.Door,
        ElevatorACR = NameSpaceIdEnum.Elevator,
        GlobalMonitorPointGroup = NameSpaceIdEnum.MonitorPointGlobalGroup,
        Procedure = NameSpaceIdEnum.TriggerProcedure,
        FloorACR = NameSpaceIdEnum.ElevatorFloor,
        ElevatorFloorGroupACR = NameSpaceIdEnum.ElevatorFloorGroup,
        Rack = NameSpaceIdEnum.Cabinet,
        RackMonitorPoint = -1,
        RackControlPoint = -2,
        RackMonitorPointGroup = -3,
        FloorGroupACR = -4,
        CardholderGroupFloorGroupACR = -5,
        AccessGroupFloorGroupACR = -6,
        ArmDisarmACR = -7,
        AccessAreaDetectorPointACR = -8,
        RandomWeightedProcedure = -9,
        TriggerVar = -10,

        // Namespace ids from 1000 on belong to plug-ins (see 027's LinkNode).
        Plugin = 1000,
    }
}
