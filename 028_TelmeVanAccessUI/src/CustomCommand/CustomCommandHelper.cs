using System.Collections.Generic;
using System.Linq;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    /// <summary>
    /// The points a group command reaches, read from the group's members in the system database:
    /// for each controller (SCP_ID) the Mercury indexes of the group's points on it.
    /// </summary>
    public static class CustomCommandHelper
    {
        /// <summary>
        /// Get all the controllers and doors of a door group (or the elevators of an elevator
        /// group: both are readers).
        /// </summary>
        public static Dictionary<short, List<short>> GetControllerDoorsToAffect(Objects.Global.GlobalGroup doorGroup)
        {
            // The group's doors are reread from the database on every action. A change to group
            // membership applies from the next click without reopening the form.
            var controllerDoorsDictionary = new Dictionary<short, List<short>>();
            using (var dac = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Doors are joined to group membership on ACR_ID. The filter uses both the
                // namespace and the group node ID, so a node ID that appears in another namespace
                // does not pull in its doors.
                var doorsSelectedQuery = from doors in dac.AccessControlReaders
                                         join globalPoints in dac.GlobalGroupPoints on doors.ACR_ID equals globalPoints.GlobalGroupPoint_ID
                                         where globalPoints.NameSpace_ID == doorGroup.NameSpaceID
                                             && globalPoints.GlobalGroup_ID == doorGroup.Node_ID
                                         select doors;

                // SCP_ID and Mercury_ACR_Index are read with .Value. A door row with either column
                // null throws InvalidOperationException, and the whole action fails.
                foreach (AccessControlReader dbAcr in doorsSelectedQuery)
                {
                    // Door indexes are grouped by controller ID so each controller's doors can be
                    // handled together. The result is a new dictionary on each call, and it is
                    // empty when the group has no doors.
                    if (controllerDoorsDictionary.ContainsKey(dbAcr.SCP_ID.Value))
                    {
                        controllerDoorsDictionary[dbAcr.SCP_ID.Value].Add(dbAcr.Mercury_ACR_Index.Value);
                    }
                    else
                    {
                        var list = new List<short>();
                        list.Add(dbAcr.Mercury_ACR_Index.Value);
                        controllerDoorsDictionary.Add(dbAcr.SCP_ID.Value, list);
                    }
                }
            }
            return controllerDoorsDictionary;
        }

        /// <summary>
        /// The group's doors by their default access mode: for each default mode the doors (by
        /// controller) that return to it when the group is locked.
        /// </summary>
        public static Dictionary<short, Dictionary<short, List<short>>> GetControllerDoorsToAffectWithDefaultMode(DoorGroup doorGroup)
        {
            var doorsByDefaultMode = new Dictionary<short, Dictionary<short, List<short>>>();
            using (var dac = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var doorsSelectedQuery = from doors in dac.AccessControlReaders
                                         join globalPoints in dac.GlobalGroupPoints on doors.ACR_ID equals globalPoints.GlobalGroupPoint_ID
                                         where globalPoints.NameSpace_ID == doorGroup.NameSpaceID
                                             && globalPoints.GlobalGroup_ID == doorGroup.Node_ID
                                         select doors;
                foreach (AccessControlReader dbAcr in doorsSelectedQuery)
                {
                    short mode = dbAcr.Default_Mode_ID.Value;
                    if (!doorsByDefaultMode.ContainsKey(mode))
                        doorsByDefaultMode.Add(mode, new Dictionary<short, List<short>>());
                    Add(doorsByDefaultMode[mode], dbAcr.SCP_ID.Value, dbAcr.Mercury_ACR_Index.Value);
                }
            }
            return doorsByDefaultMode;
        }

        /// <summary>
        /// Get all the controllers and control points of a control point group.
        /// </summary>
        public static Dictionary<short, List<short>> GetControllerControlPointsToAffect(ControlPointGlobal controlPointGroup)
        {
            var controlPointsToAffect = new Dictionary<short, List<short>>();
            using (var dac = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var pointsSelectedQuery = from points in dac.ControlPoints
                                          join globalPoints in dac.GlobalGroupPoints on points.ControlPoint_ID equals globalPoints.GlobalGroupPoint_ID
                                          where globalPoints.NameSpace_ID == controlPointGroup.NameSpaceID
                                              && globalPoints.GlobalGroup_ID == controlPointGroup.Node_ID
                                          select points;
                foreach (var dbPoint in pointsSelectedQuery)
                    Add(controlPointsToAffect, dbPoint.SCP_ID.Value, dbPoint.Mercury_ControlPoint_Index.Value);
            }
            return controlPointsToAffect;
        }

        private static void Add(Dictionary<short, List<short>> controllerPoints, short scpId, short mercuryIndex)
        {
            if (!controllerPoints.ContainsKey(scpId))
                controllerPoints.Add(scpId, new List<short>());
            controllerPoints[scpId].Add(mercuryIndex);
        }
    }
}
