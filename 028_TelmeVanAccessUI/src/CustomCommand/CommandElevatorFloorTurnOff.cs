/*
 * Turns off a single elevator floor by writing the system never-active time zone into the floor's
 * override slot. The database is changed first, and the access level is then downloaded to the
 * floor's controller. On success, the zone itself is downloaded, an update event is raised and a
 * zone status request is sent. On failure, the saved override is restored.
 */
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using System.Windows.Forms;

using Ac = TelmeVan.Access.Common;
using Pr = TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandElevatorFloorTurnOff : CustomCommandBase
    {
        public override void Execute()
        {
            bool success = ExecuteWithResult();
            if (!success)
                MessageBox.Show(Constant.CmdFailed, Constant.CmdResult);
        }

        public bool ExecuteWithResult()
        {
            if (CheckPermission())
            {
                var elevatorFloor = PointBO as ElevatorFloor;
                // The floor index is zero-based, so floor 5 reads entry 4.
                var elevAccessLevelTimeZone = ElevAccessLevelTimeZone.Read(elevatorFloor.ElevAccessLevel_ID, elevatorFloor.myFloor - 1);
                var electionTimezone = elevAccessLevelTimeZone.TimeZone_ID;
                var overrideTimezone = elevAccessLevelTimeZone.OverRideTimeZone_ID;
                // These values are captured before the change so that the failure branch can
                // restore them.
                var times = TelmeVan.Premisys.TimeZone.SystemNeverActiveTimeZoneID.Value;
                // The controller needs a record for the never-active zone before the floor can
                // reference it. It is inserted only when Read returns null.
                if (TelmeVan.Premisys.SCPTimeZone.Read(elevatorFloor.myACR.SCP_ID.Value, times) is null)
                    TelmeVan.Premisys.SCPTimeZone.Insert(elevatorFloor.myACR.SCP_ID.Value, times);

                //Update database here... we are not getting errors with hardware update
                ElevAccessLevelTimeZone.SetTimeZone(elevatorFloor.ElevAccessLevel_ID, (short)(elevatorFloor.myFloor - 1), electionTimezone.Value, times);

                // Success depends only on this download. The later zone download and status
                // request do not affect the return value.
                bool success = Asi.DownloadElevatorAccessLevelConfig(elevatorFloor.myACR.SCP_ID.Value, elevatorFloor.ElevAccessLevel_ID).HasSuccesses;
                if (success)
                {
                    Asi.DownloadTimezones(elevatorFloor.myACR.SCP_ID.Value, times);
                    // This passes false as the update flag, where the group commands pass true.
                    Asi.EventClient.NotifyElevatorFloorUpdateEvent(elevatorFloor.Node_ID, false);
                    Asi.StatusRequestTimezone(elevatorFloor.myACR.SCP_ID.Value, times, 1, CompleteRead);
                }
                else
                    ElevAccessLevelTimeZone.SetTimeZone(elevatorFloor.ElevAccessLevel_ID, (short)(elevatorFloor.myFloor - 1), electionTimezone.Value, overrideTimezone);
                // Execute shows the failure box when this is false, including after the rollback
                // above.
                return success;
            }
            return false;
        }

        private static void CompleteRead(System.IAsyncResult result)
        {

        }
    }
}
