/*
 * Returns every elevator floor in a floor group to normal on a background thread by setting each
 * floor's override timezone back to its regular timezone, then pushing the changes to each
 * controller. Floors are grouped by controller. Each controller's edits are written and
 * downloaded, then either confirmed with timezone downloads and update events or rolled back to
 * the saved values. Both entry points check permission first and differ only in whether an
 * all-success run is still reported.
 */
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandElevatorFloorGroupReturnToNormal : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                Thread thread = new Thread(() => ExecuteForReal(Methods, Asi))
                {
                    Name = "CommandElevatorFloorGroupReturnToNormal"
                };
                thread.Start();
            }
        }

        public void ExecuteWithSuccessNotification()
        {
            if (CheckPermission())
            {
                Thread thread = new Thread(() => ExecuteForReal(Methods, Asi, true))
                {
                    Name = "CommandElevatorFloorGroupReturnToNormal"
                };
                thread.Start();
            }
        }

        private void ExecuteForReal(IMainFormAccessMethods Methods, IAsi Asi, bool notifySuccess = false)
        {
            // Grab list of floors
            List<GlobalGroupPoints> points = GlobalGroup.EnumerateGlobalPoints(
                this.PointBO.Node_ID,
                GlobalGroupType.ElevatorFloor);

            var floors = points.Select(x => new ElevatorFloor(x.GlobalGroupPoint_ID)).ToList();
            
            List<ElevatorFloor> successfulFloors = new List<ElevatorFloor>();
            List<ElevatorFloor> failedFloors = new List<ElevatorFloor>();
            Dictionary<short, Tuple<short?, short?>> result;

            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Maps every elevator floor's node to its reader's controller and paired reader
                // for the lookups below; ToDictionary throws on a duplicate node, and a group
                // floor missing from this join makes result[...] throw KeyNotFoundException.
                result = (from ef in db.ElevatorFloors
                            join acr in db.AccessControlReaders on ef.ACR_ID equals acr.ACR_ID
                            select new
                            {
                                Node_ID = ef.Node_ID,
                                SCP_ID = acr.SCP_ID,
                                Pair_ACR_ID = acr.Pair_ACR_ID
                            })
                            .ToDictionary(x => x.Node_ID, x => Tuple.Create(x.SCP_ID, x.Pair_ACR_ID));
            }
            
            // The key is the nullable controller id; a floor without one makes Key.Value throw
            // below.
            var floorGroups = floors.GroupBy(x => result[x.Node_ID].Item1);

            var elAccessLevelTimeZones = new List<Tuple<short, short, short?, short>>();

            // This list is never cleared, so each later controller also receives the timezones
            // collected for earlier controllers.
            var timeZonesUpdated = new List<short>();             // Timezones that have had changes to them sent to the panel

            foreach (var floorGroup in floorGroups)
            {
                var scp_id = floorGroup.Key.Value;
                bool success;
                // Cleared per controller so that a rollback only touches this controller's floors.
                elAccessLevelTimeZones.Clear();
                
                foreach (var x in floorGroup)
                {
                    var elAccessLevelId = result[x.Node_ID].Item2.Value;
                    // Floor numbers are one-based while access level entries are zero-based:
                    // myFloor 3 reads and writes entry 2.
                    var aallConfig = ElevAccessLevelTimeZone.Read(elAccessLevelId, x.myFloor - 1);
                    timeZonesUpdated.Add(aallConfig.TimeZone_ID.Value);
                    // The saved tuple holds level id, entry index, timezone and override timezone,
                    // which the rollback writes back in that order.
                    elAccessLevelTimeZones.Add(Tuple.Create(elAccessLevelId, (short)(x.myFloor - 1), aallConfig.TimeZone_ID, aallConfig.OverRideTimeZone_ID));
                    // Passing the regular timezone for both values makes the override timezone
                    // equal to the regular one.
                    ElevAccessLevelTimeZone.SetTimeZone(elAccessLevelId, (short)(x.myFloor - 1), aallConfig.TimeZone_ID.Value, aallConfig.TimeZone_ID.Value);
                }

                // Send updated data to panel
                success = floorGroup.Select(x => x.ElevAccessLevel_ID).Distinct().ToList()
                    .Select(id => Asi.DownloadElevatorAccessLevelConfig(scp_id, id).HasSuccesses).ToList().All(s => s);
                
                if (success)
                {
                    timeZonesUpdated.Distinct().ToList().ForEach(x => Asi.DownloadTimezones(scp_id, x));
                    floorGroup.Select(x => x.Node_ID).Distinct().ToList().ForEach(x => Asi.EventClient.NotifyElevatorFloorUpdateEvent(x, true));
                    // Status requests use CompleteRead, which ignores the result.
                    timeZonesUpdated.Distinct().ToList().ForEach(x => Asi.StatusRequestTimezone(scp_id, x, 1, new AsyncCallback(CompleteRead)));
                    successfulFloors.AddRange(floorGroup);
                }
                else
                {
                    // On failure, the entries recorded for this controller are rolled back.
                    elAccessLevelTimeZones.ForEach(x => ElevAccessLevelTimeZone.SetTimeZone(x.Item1, x.Item2, x.Item3.Value, x.Item4));
                    failedFloors.AddRange(floorGroup);
                }
            }

            // With no failures the summary is skipped unless success notification was requested.
            if (!failedFloors.Any() && !notifySuccess)
            {
                return;
            }

            ElevatorFloorGroupAction.DisplayActionResult(successfulFloors, failedFloors);
        }

        private static void CompleteRead(IAsyncResult result)
        { }
    }
}
