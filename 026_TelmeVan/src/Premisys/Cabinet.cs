/*
 * Loads cabinet nodes from the Premisys database as Cabinet objects. Enumerate returns light
 * objects holding only name, node id and node, while Read builds one full cabinet: its monitor
 * points keyed by location, and its front and back elevator floors resolved to reader, controller
 * and floor numbers. Each method opens and disposes its own data context, so the returned objects
 * are no longer attached to it. A front or back side that cannot be resolved is stored as -1 ids
 * rather than nulls.
 */
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan.Premisys
{
    public class Cabinet : AccessUIBase
    {
        /// <summary>
        /// Nodes whose NameSpace_ID equals this value are treated as cabinets by both query
        /// methods.
        /// </summary>
        private const short _namespaceId = 152;

        /// <summary>
        /// These values also serve as parent namespace ids of monitor-point and elevator-floor
        /// nodes; Read's range filter relies on FrontDpi through BackMechanical being the
        /// contiguous run 153 to 161.
        /// </summary>
        public enum RackMonoitorPointLocation : short
        {
            FrontDpi = 153,
            BackDpi = 154,
            LeftPanel = 155,
            RightPanel = 156,
            TopPanel = 157,
            FrontElectronic = 158,
            FrontMechanical = 159,
            BackElectronic = 160,
            BackMechanical = 161
        }

        public string Name { get; private set; }

        public short NodeId { get; private set; }

        /// <summary>
        /// Taken from the front side's reader only, so it is -1 whenever no front floor resolves,
        /// even if a back floor does.
        /// </summary>
        public short ScpId { get; private set; }

        public short FrontAcrId { get; private set; }

        public short BackAcrId { get; private set; }

        public short FrontFloorId { get; private set; }

        public short BackFloorId { get; private set; }

        /// <summary>
        /// Falls back to 5 when that side has no resolved floor.
        /// </summary>
        public short? FrontDefaultMode { get; private set; }
        public short? BackDefaultMode { get; private set; }

        /// <summary>
        /// Set only by Read; cabinets from Enumerate leave it null.
        /// </summary>
        public Dictionary<RackMonoitorPointLocation, MonitorPoint> MonitorPointDictionary { get; private set; }
   
        public override short NamespaceId => _namespaceId;

        public override short Id => NodeId;

        /// <summary>
        /// All properties except Name, NodeId and the node stay at their defaults: ids 0, modes and
        /// the dictionary null.
        /// </summary>
        public static List<Cabinet> Enumerate()
        {
            List<Cabinet> rackList;
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                rackList = context.Nodes
                                .Where(s => s.NameSpace_ID == _namespaceId)
                                .Select(t => new Cabinet { Name = t.Name, NodeId = t.Node_ID, _node = t })
                                .ToList();
            }

            return rackList;
        }

        /// <summary>
        /// Creates a Cabinet object along with a dictionary that contains the MonitorPoints info
        /// </summary>
        public static Cabinet Read(short nodeId)
        {
            Cabinet rack;
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var rackNode = context.Nodes.FirstOrDefault(s => s.NameSpace_ID == _namespaceId && s.Node_ID == nodeId);

                // Returns null when no cabinet node has this id.
                if (rackNode == null)
                    return null;

                // Only the namespace filter runs in the database; after the first ToList the
                // parent filter and the join run in memory over the MonitorPoints table. The range
                // filter makes the enum cast valid, and ToDictionary throws if two monitor points
                // share one location under this cabinet.
                var monitorPoints = context.Nodes
                                        .Where(s => s.NameSpace_ID == NameSpaceIdEnum.MonitorPoint
                                            && s.Parent_NameSpace_ID != null
                                            && s.Parent_NameSpace_ID >= (short)RackMonoitorPointLocation.FrontDpi
                                            && s.Parent_NameSpace_ID <= (short)RackMonoitorPointLocation.BackMechanical)
                                        .ToList()
                                        .Where(s => s.Parent_Node_ID == rackNode.Node_ID)
                                        .ToList()
                                        .Join(context.MonitorPoints, mpNode => mpNode.Node_ID, monitorPoint => monitorPoint.MonitorPoint_ID, (mpNode, monitorPoint) => new { mpNode, monitorPoint } )
                                        .ToList()
                                .ToDictionary(s => (RackMonoitorPointLocation)s.mpNode.Parent_NameSpace_ID.Value, s => s.monitorPoint);

                // A floor survives only if it sits under FrontDpi or BackDpi, has a floor number,
                // and its reader has a controller id; any other floor drops out without error.
                var floorElevator = context.Nodes
                                        .Where(s => s.NameSpace_ID == NameSpaceIdEnum.ElevatorFloor
                                            && s.Parent_NameSpace_ID != null
                                            && (s.Parent_NameSpace_ID == (short)RackMonoitorPointLocation.FrontDpi || s.Parent_NameSpace_ID == (short)RackMonoitorPointLocation.BackDpi))
                                        .ToList()
                                        .Where(s => s.Parent_Node_ID == rackNode.Node_ID)
                                        .ToList()
                                        .Join(context.ElevatorFloors, efNode => efNode.Node_ID, elevatorFloor => elevatorFloor.Node_ID, (efNode, elevatorFloor) => new { efNode, elevatorFloor })
                                        .Where(s => s.elevatorFloor.FloorNumber.HasValue)
                                        .ToList()
                                        .Join(context.AccessControlReaders, elevFloor => elevFloor.elevatorFloor.ACR_ID, acr => acr.ACR_ID, (elevFloor, acr) => new { elevFloor, acr })
                                        .Where (s => s.acr.SCP_ID.HasValue)
                                        .ToList();

                // With several floors under one side, the first in list order wins.
                var front = floorElevator.FirstOrDefault(s => s.elevFloor.efNode.Parent_NameSpace_ID == (short)RackMonoitorPointLocation.FrontDpi);
                var back = floorElevator.FirstOrDefault(s => s.elevFloor.efNode.Parent_NameSpace_ID == (short)RackMonoitorPointLocation.BackDpi);

                // Example: only a back floor with reader 12 on floor 3 resolves, giving ScpId -1,
                // FrontAcrId -1, FrontFloorId -1, BackAcrId 12, BackFloorId 3, FrontDefaultMode 5
                // and BackDefaultMode from that reader.
                rack =  new Cabinet
                {
                    NodeId = rackNode.Node_ID,
                    Name = rackNode.Name,
                    _node = rackNode,
                    MonitorPointDictionary = monitorPoints,
                    ScpId = (short)(front?.acr?.SCP_ID ?? -1),
                    FrontAcrId = (short)(front?.elevFloor?.elevatorFloor?.ACR_ID ?? -1),
                    FrontFloorId = (short)(front?.elevFloor?.elevatorFloor?.FloorNumber ?? -1),
                    BackAcrId = (short)(back?.elevFloor?.elevatorFloor?.ACR_ID ?? -1),
                    BackFloorId = (short)(back?.elevFloor?.elevatorFloor?.FloorNumber ?? -1),
                    FrontDefaultMode = front != null ? front.acr.Default_Mode_ID : (short)5,
                    BackDefaultMode = back != null ? back.acr.Default_Mode_ID : (short)5
                };
            }

            return rack;
        }
    }
    
}
