/*
 * Turns on every elevator floor in the current point's global group by putting the system
 * always-active time zone into each floor's override slot. It works in per-controller batches on a
 * background thread. Floors are mapped to a controller and access level by one joined query. The
 * database is updated, then the changed access levels are downloaded. If a download fails, that
 * controller's floors are rolled back. Results are collected across controllers for a single
 * dialog at the end.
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
    public class CommandElevatorFloorGroupTurnOn : CustomCommandBase
    {
        public override void Execute()
        {
            if (CheckPermission())
            {
                System.Threading.Thread myRequestThread = new(() => ExecuteForReal(Methods, Asi)) { Name = "CommandElevatorFloorGroupTurnOn" };
                myRequestThread.Start();
            }
        }

        /// <summary>
        /// Like Execute, but the dialog is shown even when nothing failed.
        /// </summary>
        public void ExecuteWithSuccessNotification()
        {
            if (CheckPermission())
            {
                System.Threading.Thread myRequestThread = new(() => ExecuteForReal(Methods, Asi, true)) { Name = "CommandElevatorFloorGroupTurnOn" };
                myRequestThread.Start();
            }
        }


        private void ExecuteForReal(IMainFormAccessMethods Methods, IAsi Asi, bool notifySuccess = false)
        {
            var globalPoints = GlobalGroup.EnumerateGlobalPoints(PointBO.Node_ID, GlobalGroupType.ElevatorFloor);
            var elevFloorList = globalPoints.Select(x => new ElevatorFloor(x.GlobalGroupPoint_ID)).ToList();
            var allSuccesses = new List<ElevatorFloor>();
            var allFailures = new List<ElevatorFloor>();

            // This map is keyed by floor Node_ID. It pairs the reader's SCP_ID (the grouping key)
            // with its Pair_ACR_ID (the access level id). A repeated Node_ID makes ToDictionary
            // throw.
            Dictionary<short, Tuple<short?, short?>> floorLocations;
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                floorLocations = context.ElevatorFloors
                    .Join(context.AccessControlReaders, ef => ef.ACR_ID, acr => acr.ACR_ID, (ef, acr) => new { ef.Node_ID, acr.SCP_ID, acr.Pair_ACR_ID })
                    .ToDictionary(x => x.Node_ID, x => Tuple.Create(x.SCP_ID, x.Pair_ACR_ID));
            }

            // Groups floors by controller. For example, three floors on controllers 2, 5 and 5
            // produce two batches.
            var groups = elevFloorList.GroupBy(x => floorLocations[x.Node_ID].Item1);
            var times = TelmeVan.Premisys.TimeZone.SystemAlwaysActiveTimeZoneID.Value;

            foreach (var group in groups)
            {
                short scpId = group.Key.Value;
                // Creates the controller's link to the always-active zone if it is absent, before
                // any floor references that zone.
                if (SCPTimeZone.Read(scpId, times) is null)
                    SCPTimeZone.Insert(scpId, times);

                // Each entry holds the level id, the floor index (myFloor minus one), and the
                // original primary and override zones. A failed batch restores from these.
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

                // Success requires the download of every access level changed in the batch.
                var downloadResults = modiftList.Select(x => x.Item1).Distinct().Select(id => Asi.DownloadElevatorAccessLevelConfig(scpId, id).HasSuccesses).ToList();
                bool success = downloadResults.All(x => x);
                // On success, the zone is pushed to the controller, each distinct floor node gets
                // an update event, and a zone status request is sent.
                if (success)
                {
                    Asi.DownloadTimezones(scpId, times);
                    group.Select(x => x.Node_ID).Distinct().ToList().ForEach(x => Asi.EventClient.NotifyElevatorFloorUpdateEvent(x, true));
                    Asi.StatusRequestTimezone(scpId, times, 1, CompleteRead);
                    allSuccesses.AddRange(group);
                }
                else
                {
                    // Writes back the pre-change zones for this batch only. Other controllers keep
                    // their results.
                    modiftList.ForEach(x => ElevAccessLevelTimeZone.SetTimeZone(x.Item1, x.Item2, x.Item3.Value, x.Item4));
                    allFailures.AddRange(group);
                }
            }
            // Without notifySuccess, a dialog appears only if some controller failed.
            if (allFailures.Any() || notifySuccess)
                ElevatorFloorGroupAction.DisplayActionResult(allSuccesses, allFailures);

        }
        private static void CompleteRead(IAsyncResult result)
        {

        }
    }
}
