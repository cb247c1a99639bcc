/*
 * Momentarily unlocks a single elevator floor. It first downloads the floor's access level
 * configuration to its controller. The unlock command is sent only if that download succeeds.
 */
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using System.Windows.Forms;

using Ac = TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.CustomCommand
{
    public class CommandElevatorFloorPulse : CustomCommandBase
    {
        public override void Execute()
        {
            // A permission refusal also returns false and so shows the failure box.
            bool success = ExecuteWithResult();
            if (!success)
                MessageBox.Show(Constant.CmdFailed, Constant.CmdResult);
        }

        public bool ExecuteWithResult()
        {
            if (!CheckPermission())
                return false;

            // PointBO is expected to be an ElevatorFloor. The as-cast yields null for any other
            // type.
            var elevatorFloor = PointBO as ElevatorFloor;
            bool success = Asi.DownloadElevatorAccessLevelConfig(elevatorFloor.myACR.SCP_ID.Value, elevatorFloor.ElevAccessLevel_ID).HasSuccesses;
            // The unlock uses the reader's controller and index, the floor number, and the
            // reader's Strike_Max_Time. Completion is reported to ResultHandler.
            if (success)
                Asi.AcrMomentaryUnlockCommand(System.Convert.ToInt16(elevatorFloor.myACR.SCP_ID), System.Convert.ToInt16(elevatorFloor.myACR.Mercury_ACR_Index),
                    elevatorFloor.myFloor, elevatorFloor.myACR.Strike_Max_Time.Value, 0, 0, ResultHandler);
            return success;
        }
    }
}
