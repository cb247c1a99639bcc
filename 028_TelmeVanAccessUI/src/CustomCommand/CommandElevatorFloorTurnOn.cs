/*
 * Turns an elevator floor on by pointing that floor's override time zone at the system
 * always-active time zone and downloading the change to the floor's SCP. ExecuteWithResult does
 * the database and controller work and reports success, and Execute wraps it with a failure
 * message box. When the download reports no successes, the previous override time zone is written
 * back.
 */
using System;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    /// <summary>
    /// This custom command class is used to turn On an Elevator Floor
    /// </summary>
    public class CommandElevatorFloorTurnOn : CustomCommandBase
    {
        public override void Execute()
        {
            // A failed permission check also returns false, so that case shows the same failure
            // message.
            if (ExecuteWithResult() == false)
            {
                MessageBox.Show(Constant.CmdFailed, Constant.CmdResult);
            }
        }

        /// <summary>
        /// This method execute the command and returns the result
        /// </summary>
        /// <returns>return bool value for Success/Failure</returns>
        public bool ExecuteWithResult()
        {
            if (CheckPermission())
            {
                var elevatorFloor = PointBO as ElevatorFloor;
                // The floor number is reduced by one to form the table index. Example: myFloor 3
                // reads and writes index 2.
                var requestedElevFloorAccess = ElevAccessLevelTimeZone.Read(elevatorFloor.ElevAccessLevel_ID, elevatorFloor.myFloor - 1);
                var currentTimeZone = requestedElevFloorAccess.TimeZone_ID;
                // The existing override is kept so it can be restored if the download fails.
                var currentOverrideTimeZone = requestedElevFloorAccess.OverRideTimeZone_ID;
                
                short alwaysActiveTimeZoneIndex = TelmeVan.Premisys.TimeZone.SystemAlwaysActiveTimeZoneID.Value;
                var existingAlwaysActiveRecordForSCP = SCPTimeZone.Read(elevatorFloor.myACR.SCP_ID.Value, alwaysActiveTimeZoneIndex);
                // Adds a record for the always-active index to the SCP's time zones when it is
                // missing, before the floor references that index.
                if (existingAlwaysActiveRecordForSCP == null)
                {
                    SCPTimeZone.Insert(elevatorFloor.myACR.SCP_ID.Value, alwaysActiveTimeZoneIndex);
                }
                // The normal time zone is kept, and only the override is replaced by the
                // always-active index.
                ElevAccessLevelTimeZone.SetTimeZone(elevatorFloor.ElevAccessLevel_ID, (short)(elevatorFloor.myFloor - 1), (short)currentTimeZone, alwaysActiveTimeZoneIndex);

                var validateResult = Asi.DownloadElevatorAccessLevelConfig(elevatorFloor.myACR.SCP_ID.Value, elevatorFloor.ElevAccessLevel_ID);
                var success = validateResult.HasSuccesses;

                if (success)
                {
                    // The time zone download, the floor update event and the status request are
                    // sent only after the access-level download reports a success.
                    Asi.DownloadTimezones(elevatorFloor.myACR.SCP_ID.Value, alwaysActiveTimeZoneIndex);
                    Asi.EventClient.NotifyElevatorFloorUpdateEvent(elevatorFloor.Node_ID, true);
                    Asi.StatusRequestTimezone(elevatorFloor.myACR.SCP_ID.Value, alwaysActiveTimeZoneIndex, (short)StatusRequest.OnOffNormal, new AsyncCallback(CompleteRead));
                }
                else
                {
                    // Puts back the override time zone read at the start, undoing the change made
                    // above.
                    ElevAccessLevelTimeZone.SetTimeZone(elevatorFloor.ElevAccessLevel_ID, (short)(elevatorFloor.myFloor - 1), (short)currentTimeZone, (short)currentOverrideTimeZone);
                }

                return success;
            }

            return false;
        }

        /// <summary>
        /// The status request's callback does nothing with its result.
        /// </summary>
        private static void CompleteRead(IAsyncResult result) { }
    }
}
