/*
 * Turns off every elevator floor in the current point's global group by writing the system
 * never-active time zone into each floor's override slot. The floors are handled one controller at
 * a time. The public entry points check permission on the caller's thread, then run ExecuteForReal
 * on a new named thread. If a controller's download fails, the saved zones for that controller's
 * floors are written back. A result dialog appears on any failure, or always when success
 * notification was requested.
 */
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Linq;
using System.Windows.Forms;

using Ac = TelmeVan.Access.Common;
using Pr = TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandElevatorFloorGroupTurnOff : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                System.Threading.Thread myRequestThread = new(() => ExecuteForReal(Methods, Asi)) { Name = "CommandElevatorFloorGroupTurnOff" };
                myRequestThread.Start();
            }
        }

        /// <summary>
        /// Same as Execute, except that the result dialog is also shown when every controller
        /// succeeded.
        /// </summary>
        public void ExecuteWithSuccessNotification()
        {
            if (CheckPermission())
            {
                System.Threading.Thread myRequestThread = new(() => ExecuteForReal(Methods, Asi, true)) { Name = "CommandElevatorFloorGroupTurnOff" };
                myRequestThread.Start();
            }
        }


        private void ExecuteForReal(IMainFormAccessMethods Methods, IAsi Asi, bool notifySuccess = false)
        {
            var globalPoints = GlobalGroup.EnumerateGlobalPoints(PointBO.Node_ID, GlobalGroupType.ElevatorFloor);
            var elevFloorList = globalPoints.Select(x => new ElevatorFloor(x.GlobalGroupPoint_ID)).ToList();
            var allSuccesses = new List<ElevatorFloor>();
            var allFailures = new List<ElevatorFloor>();

            // This map is keyed by floor Node_ID. Item1 is the reader's SCP_ID, used as the
            // controller id, and Item2 is its Pair_ACR_ID, used as the access level id.
            // ToDictionary throws on a duplicate Node_ID.
            Dictionary<short, Tuple<short?, short?>> floorLocations;
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                floorLocations = context.ElevatorFloors
                    .Join(context.AccessControlReaders, ef => ef.ACR_ID, acr => acr.ACR_ID, (ef, acr) => new { ef.Node_ID, acr.SCP_ID, acr.Pair_ACR_ID })
                    .ToDictionary(x => x.Node_ID, x => Tuple.Create(x.SCP_ID, x.Pair_ACR_ID));
            }

            // For example, floors on controllers 4, 4 and 7 form two groups. A floor missing from
            // floorLocations throws KeyNotFoundException here.
            var groups = elevFloorList.GroupBy(x => floorLocations[x.Node_ID].Item1);
            var times = TelmeVan.Premisys.TimeZone.SystemNeverActiveTimeZoneID.Value;

            foreach (var group in groups)
            {
                short scpId = group.Key.Value;
                // Ensures the controller has a record for the never-active zone before floors are
                // pointed at it.
                if (SCPTimeZone.Read(scpId, times) is null)
                    SCPTimeZone.Insert(scpId, times);

                // Saves the access level id, the zero-based floor index (myFloor 3 gives 2), and
                // the primary and override zones as they were before the change. These are kept
                // for rollback.
                var modiftList = new List<Tuple<short, short, short?, short>>();
                foreach (var elevatorFloor in group)
                {
                    short elevAccessLevelId = floorLocations[elevatorFloor.Node_ID].Item2.Value;
                    var elevAccessLevelTimezone = ElevAccessLevelTimeZone.Read(elevAccessLevelId, elevatorFloor.myFloor - 1);
                    var electionTimezone = elevAccessLevelTimezone.TimeZone_ID;
                    var overrideTimezone = elevAccessLevelTimezone.OverRideTimeZone_ID;
                    modiftList.Add(Tuple.Create(elevAccessLevelId, (short)(elevatorFloor.myFloor - 1), electionTimezone, overrideTimezone));

                    //Update database here... we are not getting errors with hardware update
                    ElevAccessLevelTimeZone.SetTimeZone(elevAccessLevelId, (short)(elevatorFloor.myFloor - 1), electionTimezone.Value, times);
                }

                // Every access level changed in the batch is downloaded to the controller.
                bool success = modiftList.Select(x => x.Item1).Distinct().ToList()
                    .Select(id => Asi.DownloadElevatorAccessLevelConfig(scpId, id).HasSuccesses).ToList().All(ok => ok);
                // Hardware follow-up runs only if every distinct access level downloaded. A
                // failure affects only this controller's floors, and the loop continues with the
                // next controller.
                if (success)
                {
                    Asi.DownloadTimezones(scpId, times);
                    group.Select(x => x.Node_ID).Distinct().ToList().ForEach(x => Asi.EventClient.NotifyElevatorFloorUpdateEvent(x, true));
                    Asi.StatusRequestTimezone(scpId, times, 1, CompleteRead);
                    allSuccesses.AddRange(group);
                }
                else
                {
                    // Undoes the earlier database write by restoring each saved primary and
                    // override zone.
                    modiftList.ForEach(x => ElevAccessLevelTimeZone.SetTimeZone(x.Item1, x.Item2, x.Item3.Value, x.Item4));
                    allFailures.AddRange(group);
                }
            }

            if (allFailures.Any() || notifySuccess)
                ElevatorFloorGroupAction.DisplayActionResult(allSuccesses, allFailures);
        }

        private static void CompleteRead(IAsyncResult result)
        {

        }
    }
}
