/*
 * Clears a single floor's override by setting it equal to the floor's primary time zone, then
 * downloads the access level. If the download fails, the previous override is put back. The update
 * event and zone status request are sent whether or not the download succeeded.
 */
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using System.Windows.Forms;

using Ac = TelmeVan.Access.Common;
using Pr = TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandElevatorFloorReturnToNormal : CustomCommandBase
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
                // Reads the floor's entry using the zero-based index, for example myFloor 1 gives
                // 0.
                var elevAccessLevelTimeZone = ElevAccessLevelTimeZone.Read(elevatorFloor.ElevAccessLevel_ID, elevatorFloor.myFloor - 1);
                // Writing the primary zone into both slots means no separate override schedule
                // remains.
                ElevAccessLevelTimeZone.SetTimeZone(elevatorFloor.ElevAccessLevel_ID, (short)(elevatorFloor.myFloor- 1), elevAccessLevelTimeZone.TimeZone_ID.Value, elevAccessLevelTimeZone.TimeZone_ID.Value);
                bool success = Asi.DownloadElevatorAccessLevelConfig(elevatorFloor.myACR.SCP_ID.Value, elevatorFloor.ElevAccessLevel_ID).HasSuccesses;
                // Only the primary zone is downloaded, because it is now the only zone the floor
                // references.
                if (success)
                    Asi.DownloadTimezones(elevatorFloor.myACR.SCP_ID.Value, elevAccessLevelTimeZone.TimeZone_ID.Value);
                else
                    ElevAccessLevelTimeZone.SetTimeZone(elevatorFloor.ElevAccessLevel_ID, (short)(elevatorFloor.myFloor - 1), elevAccessLevelTimeZone.TimeZone_ID.Value, elevAccessLevelTimeZone.OverRideTimeZone_ID);
                // This step and the status request run on both paths, so observers are refreshed
                // even after a rollback.
                Asi.EventClient.NotifyElevatorFloorUpdateEvent(elevatorFloor.Node_ID, true);
                Asi.StatusRequestTimezone(elevatorFloor.myACR.SCP_ID.Value, elevAccessLevelTimeZone.TimeZone_ID.Value, 1);
                return success;
            }
            // Without permission nothing is changed, and the caller shows the failure box.
            return false;
        }
    }
}
